namespace SteelData
{
    /// <summary>
    /// A reinforcement steel with the values the BIM host's steel material gives (Young and shear
    /// modulus, yield and tensile stress, damping and reduction factor), those the host's
    /// parameters give (depth, width, strength, resistance, slenderness) and those the analysis
    /// program takes (elastic modulus, coefficient, safety factor), besides the common values of
    /// <see cref="Materials.MaterialRecord"/>.
    /// </summary>
    internal class SteelMaterial : Materials.MaterialRecord
    {
        public double YoungModulus;
        public double ShearModulus;
        public double MinimumYieldStress;
        public double MinimumTensileStress;
        public double DampingRatio;
        public double ReductionFactor;

        public double reductionFactor;
        public double depth;
        public double width;
        public double strength;
        public double resistance;
        public double slenderness;

        public double ElasticModulus;
        public double Coefficient;
        public double SafetyFactor;

        public SteelMaterial()
        {
        }

        /// <summary>Copies every value; a null source leaves the defaults.</summary>
        public SteelMaterial(SteelMaterial source)
            : base(source)
        {
            if (null == (object)source) return;
            YoungModulus = source.YoungModulus;
            ShearModulus = source.ShearModulus;
            MinimumYieldStress = source.MinimumYieldStress;
            MinimumTensileStress = source.MinimumTensileStress;
            DampingRatio = source.DampingRatio;
            ReductionFactor = source.ReductionFactor;
            reductionFactor = source.reductionFactor;
            depth = source.depth;
            width = source.width;
            strength = source.strength;
            resistance = source.resistance;
            slenderness = source.slenderness;
            ElasticModulus = source.ElasticModulus;
            Coefficient = source.Coefficient;
            SafetyFactor = source.SafetyFactor;
        }

        /// <summary>Takes every value of the source, as the copy constructor does; a null source changes nothing.</summary>
        public void Assign(SteelMaterial source)
        {
            if (null == (object)source) return;
            MaterialType = source.GetMaterialType();
            SetName(source.GetName());
            SetPoissonRatio(source.GetPoissonRatio());
            SetThermalExpansion(source.GetThermalExpansion());
            SetDensity(source.GetDensity());
            YoungModulus = source.YoungModulus;
            ShearModulus = source.ShearModulus;
            MinimumYieldStress = source.MinimumYieldStress;
            MinimumTensileStress = source.MinimumTensileStress;
            DampingRatio = source.DampingRatio;
            ReductionFactor = source.ReductionFactor;
            reductionFactor = source.reductionFactor;
            depth = source.depth;
            width = source.width;
            strength = source.strength;
            resistance = source.resistance;
            slenderness = source.slenderness;
            ElasticModulus = source.ElasticModulus;
            Coefficient = source.Coefficient;
            SafetyFactor = source.SafetyFactor;
        }
    }
}
