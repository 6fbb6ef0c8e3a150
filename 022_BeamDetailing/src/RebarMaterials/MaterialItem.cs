using BarTypes;

namespace RebarMaterials
{
    /// <summary>
    /// One material layer of a bar size: the bar diameter, the bend diameter of the bar and the
    /// bend diameter of its hooks, and the bar norm entry that names it. The bar lists build one
    /// per bar type of the host (all three diameters are then the bar diameter).
    /// </summary>
    internal class MaterialItem
    {
        private readonly double barBendDiameter;
        private readonly double bendDiameter;
        private readonly double hookBendDiameter;
        private readonly BarTypeEntry entry;

        public MaterialItem()
            : this(0.0, 0.0, 0.0, new BarTypeEntry())
        {
        }

        public MaterialItem(double barBendDiameter, double bendDiameter, double hookBendDiameter, BarTypeEntry entry)
        {
            this.barBendDiameter = barBendDiameter;
            this.bendDiameter = bendDiameter;
            this.hookBendDiameter = hookBendDiameter;
            this.entry = entry ?? new BarTypeEntry();
        }

        public BarTypeEntry GetBarType()
        {
            return entry;
        }

        public BarTypeEntry GetBar()
        {
            return entry;
        }

        public BarTypeEntry GetEntry()
        {
            return entry;
        }

        public BarTypeEntry GetGrade()
        {
            return entry;
        }

        public BarTypeEntry GetMaterial()
        {
            return entry;
        }

        public BarTypeEntry GetShape()
        {
            return entry;
        }

        public double GetBarBendDiameter()
        {
            return barBendDiameter;
        }

        public double GetBendDiameter()
        {
            return bendDiameter;
        }

        public double GetHookBendDiameter()
        {
            return hookBendDiameter;
        }

        public double GetStirrupBendDiameter()
        {
            return bendDiameter;
        }
    }
}
