/*
 * Extends the base material with steel stiffness, yield and tensile stress, reduction factor and
 * damping. It compares them within 0.00001 after the base comparison has passed.
 */
using System;

namespace REX.Common.Structural.Material
{
    using Math = System.Math;
    /// <summary>
    /// Class representing a Steel material
    /// </summary>
    internal class REXMaterialSteel : REXMaterial
    {
        public double YoungModulus;
        public double ShearModulus;
        public double MinimumYieldStress;
        public double MinimumTensilStress;
        public double ReductionFactor;
        public double DampingRatio;
        
        /// <summary>
        /// Constructor
        /// </summary>
        public REXMaterialSteel()
        {
            // Clear runs the override and zeros the base values, and then the steel defaults are
            // applied: reduction factor 1.66, damping 0.06 and Poisson ratio 0.29. Thermal
            // expansion stays at 0.0 from Clear.
            this.Clear();
            this.m_Type = REXTypeMaterial.STEEL;
            this.YoungModulus = 0.0;
            this.ShearModulus = 0.0;
            this.MinimumYieldStress = 0.0;
            this.MinimumTensilStress = 0.0;
            this.ReductionFactor = 1.66;
            this.DampingRatio = 0.06;
            this.PoissonRatio = 0.29;
        }

        /// <summary>
        /// A null argument leaves the base constructor's OTHER type and defaults in place, with all
        /// steel fields at 0. Otherwise every field, including m_Type, is copied from the source.
        /// </summary>
        public REXMaterialSteel(REXMaterialSteel Material)
        {
            if (Material != null)
            {
                this.DampingRatio = Material.DampingRatio;
                this.MinimumTensilStress = Material.MinimumTensilStress;
                this.MinimumYieldStress = Material.MinimumYieldStress;
                this.Name = Material.Name;
                this.PoissonRatio = Material.PoissonRatio;
                this.ReductionFactor = Material.ReductionFactor;
                this.ShearModulus = Material.ShearModulus;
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
            base.Clear();
            this.YoungModulus = 0.0;
            this.ShearModulus = 0.0;
            this.MinimumYieldStress = 0.0;
            this.MinimumTensilStress = 0.0;
            // Clear zeros ReductionFactor as well, so a cleared steel no longer equals a newly
            // constructed one, whose factor is 1.66.
            this.ReductionFactor = 0.0;
            this.DampingRatio = 0.0;
        }

        public static bool operator ==(REXMaterialSteel param1, REXMaterialSteel param2)
        {
            double dtol = 0.00001;
            if ((object)param1 != null && (object)param2 != null)
            {
                // Casting both sides selects the base operator for type, name prefix and the
                // shared values. Comparing them as REXMaterialSteel here would call this operator
                // again.
                if ((REXMaterial)param1 != (REXMaterial)param2) return false;
                if (System.Math.Abs(param1.DampingRatio - param2.DampingRatio) > dtol) return false;
                if (System.Math.Abs(param1.MinimumTensilStress - param2.MinimumTensilStress) > dtol) return false;
                if (System.Math.Abs(param1.MinimumYieldStress - param2.MinimumYieldStress) > dtol) return false;
                if (System.Math.Abs(param1.ReductionFactor - param2.ReductionFactor) > dtol) return false;
                if (System.Math.Abs(param1.ShearModulus - param2.ShearModulus) > dtol) return false;
                if (System.Math.Abs(param1.YoungModulus - param2.YoungModulus) > dtol) return false;
            }
            // Two null steels compare equal, while a single null gives false.
            if ((object)param1 == null && (object)param2 != null) return false;
            if ((object)param1 != null && (object)param2 == null) return false;

            return true;
        }

        /// <summary>
        /// The negation of ==, with the same tolerance for every field.
        /// </summary>
        public static bool operator !=(REXMaterialSteel param1, REXMaterialSteel param2)
        {
            if (param1 == param2) return false;
            return true;
        }
    }
}
