namespace RebarHooks
{
    /// <summary>
    /// A hook type offered in the hook lists: its name (also its key), its bend angle in radians
    /// and its straight length in bar diameters. The first entry of a list is the empty "none"
    /// hook with angle and length 0.
    /// </summary>
    internal class HookItem
    {
        private readonly string name;
        private readonly double angle;
        private readonly double lengthFactor;

        public HookItem()
            : this("", 0.0, 0.0)
        {
        }

        public HookItem(string name, double angle, double lengthFactor)
        {
            this.name = name ?? "";
            this.angle = angle;
            this.lengthFactor = lengthFactor;
        }

        public string GetName()
        {
            return name;
        }

        public string GetKey()
        {
            return name;
        }

        public double GetAngle()
        {
            return angle;
        }

        public double GetLengthFactor()
        {
            return lengthFactor;
        }
    }
}
