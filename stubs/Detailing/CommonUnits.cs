// Stand-in for the detailing host's unit value types (Autodesk.SOLRADEX.Common.Units): a number in the
// drawing's work units and a unit weight in N/m3 or as a density in kg/m3.
namespace Autodesk.SOLRADEX.Common.Units
{
    public struct WorkUnits
    {
        private readonly double value;
        public WorkUnits(double value) { this.value = value; }
        public static implicit operator WorkUnits(double v) { return new WorkUnits(v); }
        public static implicit operator double(WorkUnits v) { return v.value; }
    }

    public struct N_per_m3
    {
        private readonly double value;
        public N_per_m3(double value) { this.value = value; }
        public static implicit operator double(N_per_m3 v) { return v.value; }
    }

    public struct kg_per_m3
    {
        /// <summary>Standard gravity, m/s2: a mass density times it is a unit weight.</summary>
        private const double Gravity = 9.80665;
        private readonly double value;
        public kg_per_m3(double value) { this.value = value; }
        public static explicit operator N_per_m3(kg_per_m3 v) { return new N_per_m3(v.value * Gravity); }
    }
}
