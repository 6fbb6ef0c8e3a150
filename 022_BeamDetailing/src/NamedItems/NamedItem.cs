namespace NamedItems
{
    /// <summary>
    /// A named entry read from the host or the bar database (a steel grade, a bar norm entry, a
    /// material): its name and the material properties the handlers copy to the host.
    /// </summary>
    internal class NamedItem
    {
        private string name = "";
        private double unitWeight;
        private double poissonRatio;
        private double thermalExpansionCoeff;

        public double Strength;
        public double SteelStrength;
        public double YoungModulus;
        public double ShearModulus;
        public double DampingRatio;
        public double ReductionFactor;
        public double MinimumYieldStress;
        public double MinimumTensileStress;

        public string GetName()
        {
            return name;
        }

        public void SetName(string value)
        {
            name = value ?? "";
        }

        public double GetUnitWeight()
        {
            return unitWeight;
        }

        public void SetUnitWeight(double value)
        {
            unitWeight = value;
        }

        /// <summary>
        /// The density follows from the unit weight and the standard gravity.
        /// </summary>
        public double GetDensity()
        {
            return unitWeight / 9.80665;
        }

        public double GetPoissonRatio()
        {
            return poissonRatio;
        }

        public void SetPoissonRatio(double value)
        {
            poissonRatio = value;
        }

        public double GetThermalExpansionCoeff()
        {
            return thermalExpansionCoeff;
        }

        public void SetThermalExpansionCoeff(double value)
        {
            thermalExpansionCoeff = value;
        }
    }
}
