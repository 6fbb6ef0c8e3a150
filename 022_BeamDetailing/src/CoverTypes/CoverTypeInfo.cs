namespace CoverTypes
{
    /// <summary>
    /// A concrete cover type: its name (also its key and type name) and its cover distance.
    /// </summary>
    internal class CoverTypeInfo
    {
        private readonly string name;

        public double Value;

        public CoverTypeInfo(string name, double value)
        {
            this.name = name ?? "";
            Value = value;
        }

        public double Cover
        {
            get { return Value; }
        }

        public double Distance
        {
            get { return Value; }
        }

        public double Thickness
        {
            get { return Value; }
        }

        public string GetName()
        {
            return name;
        }

        public string GetTypeName()
        {
            return name;
        }

        public string GetKey()
        {
            return name;
        }
    }
}
