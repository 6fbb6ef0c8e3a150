/*
 * Extends the base material with wood stiffness plus bending, compression, shear and tension
 * values, and has no damping ratio. It compares these within 0.00001 after the base comparison has
 * passed.
 */
using System;

namespace REX.Common.Structural.Material
{
    using Math = System.Math;
    /// <summary>
    /// Class representing a Wood material
    /// </summary>
    internal class REXMaterialWood : REXMaterial
    {
        public double YoungModulus;
        public double ShearModulus;
        public double Bending;
        public double CompresionParallel;
        public double CompresionPerpendicular;
        public double ShearParallel;
        public double TensionPerpendicular;
        
        /// <summary>
        /// Constructor
        /// </summary>
        public REXMaterialWood()
        {
            // Clear has already zeroed the base defaults, and only the WOOD type and Poisson ratio
            // 0.3 are set afterwards. Thermal expansion and unit weight therefore start at 0.0.
            this.Clear();
            this.m_Type = REXTypeMaterial.WOOD;
            this.YoungModulus = 0.0;
            this.ShearModulus = 0.0;
            this.Bending = 0.0;
            this.CompresionParallel = 0.0;
            this.CompresionPerpendicular = 0.0;
            this.ShearParallel = 0.0;
            this.TensionPerpendicular = 0.0;
            this.PoissonRatio = 0.3;
        }

        /// <summary>
        /// Copies every field, including m_Type, from the source. A null source leaves the base
        /// constructor's OTHER type, empty name, Poisson ratio 0.2 and thermal expansion 0.0000182,
        /// with all wood fields at 0.
        /// </summary>
        public REXMaterialWood(REXMaterialWood Material)
        {
            if (Material != null)
            {
                this.Bending = Material.Bending;
                this.CompresionParallel = Material.CompresionParallel;
                this.CompresionPerpendicular = Material.CompresionPerpendicular;
                this.Name = Material.Name;
                this.PoissonRatio = Material.PoissonRatio;
                this.ShearModulus = Material.ShearModulus;
                this.ShearParallel = Material.ShearParallel;
                this.TensionPerpendicular = Material.TensionPerpendicular;
                this.ThermalExpansion = Material.ThermalExpansion;
                this.m_Type = Material.Type;
                this.UnitWeight = Material.UnitWeight;
                this.YoungModulus = Material.YoungModulus;
            }
        }

        /// <summary>
        /// Clear the object
        /// </summary>
        public override void Clear()
        {
            // The base Clear resets the name and shared values but keeps the type, so a cleared
            // wood material is still WOOD.
            base.Clear();
            this.YoungModulus = 0.0;
            this.ShearModulus = 0.0;
            this.Bending = 0.0;
            this.CompresionParallel = 0.0;
            this.CompresionPerpendicular = 0.0;
            this.ShearParallel = 0.0;
            this.TensionPerpendicular = 0.0;

        }

        public static bool operator ==(REXMaterialWood param1, REXMaterialWood param2)
        {
            double dtol = 0.00001;
            if ((object)param1 != null && (object)param2 != null)
            {
                // The cast picks the base operator, so type, name prefix and the shared values are
                // checked first. The wood fields follow with an absolute tolerance, so bending
                // values 24.0 and 24.000005 compare equal.
                if ((REXMaterial)param1 != (REXMaterial)param2) return false;
                if (System.Math.Abs(param1.YoungModulus - param2.YoungModulus) > dtol) return false;
                if (System.Math.Abs(param1.ShearModulus - param2.ShearModulus) > dtol) return false;
                if (System.Math.Abs(param1.Bending - param2.Bending) > dtol) return false;
                if (System.Math.Abs(param1.CompresionParallel - param2.CompresionParallel) > dtol) return false;
                if (System.Math.Abs(param1.CompresionPerpendicular - param2.CompresionPerpendicular) > dtol) return false;
                if (System.Math.Abs(param1.ShearParallel - param2.ShearParallel) > dtol) return false;
                if (System.Math.Abs(param1.TensionPerpendicular - param2.TensionPerpendicular) > dtol) return false;
            }
            // Null handling matches the base operator: both null is equal, and only one null is
            // not.
            if ((object)param1 == null && (object)param2 != null) return false;
            if ((object)param1 != null && (object)param2 == null) return false;

            return true;
        }

        /// <summary>
        /// The negation of ==, so it uses the same tolerance and name prefix rule.
        /// </summary>
        public static bool operator !=(REXMaterialWood param1, REXMaterialWood param2)
        {
            if (param1 == param2) return false;
            return true;
        }
    }
}
