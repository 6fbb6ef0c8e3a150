/*
 * Extends the base material with concrete stiffness, compression and damping fields. It compares
 * them within the same 0.00001 tolerance after the base comparison has passed.
 */
using System;

namespace REX.Common.Structural.Material
{
    using Math = System.Math;
    /// <summary>
    /// Class representing a Concrete material
    /// </summary>
    internal class REXMaterialConcrete : REXMaterial
    {
        public double YoungModulus;
        public double ShearModulus;
        public double ConcreteCompression;
        public double DampingRatio;

        /// <summary>
        /// Constructor
        /// </summary>
        public REXMaterialConcrete()
        {
            // The base constructor has already run, and Clear then zeros every field, including
            // the base thermal expansion of 0.0000182. A new concrete material therefore ends with
            // thermal expansion 0.0, damping 0.02 and Poisson ratio 0.2.
            this.Clear();
            this.m_Type = REXTypeMaterial.CONCRETE;
            this.YoungModulus = 0.0;
            this.ShearModulus = 0.0;
            this.ConcreteCompression = 0.0;
            this.DampingRatio = 0.02;
            this.PoissonRatio = 0.2;
        }

        /// <summary>
        /// The implicit base constructor first sets OTHER and the base defaults. With a null
        /// argument those stay in place and the concrete fields remain 0.
        /// </summary>
        public REXMaterialConcrete(REXMaterialConcrete Material)
        {
            if (Material != null)
            {
                this.ConcreteCompression = Material.ConcreteCompression;
                this.DampingRatio = Material.DampingRatio;
                this.Name = Material.Name;
                this.PoissonRatio = Material.PoissonRatio;
                this.ShearModulus = Material.ShearModulus;
                this.ThermalExpansion = Material.ThermalExpansion;
                // m_Type is copied from the source rather than fixed to CONCRETE.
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
            this.ConcreteCompression = 0.0;
            this.DampingRatio = 0.0;

        }

        public static bool operator ==(REXMaterialConcrete param1, REXMaterialConcrete param2)
        {
            double dtol = 0.00001;
            if ((object)param1 != null && (object)param2 != null)
            {
                // The casts bind the base operator, which checks type, name prefix and the shared
                // values. Without them the call would resolve to this operator and recurse.
                if ((REXMaterial)param1 != (REXMaterial)param2)  return false;
                if (System.Math.Abs(param1.DampingRatio - param2.DampingRatio) > dtol)  return false;
                if (System.Math.Abs(param1.ConcreteCompression - param2.ConcreteCompression) > dtol)  return false;
                if (System.Math.Abs(param1.ShearModulus - param2.ShearModulus) > dtol) return false;
                if (System.Math.Abs(param1.YoungModulus - param2.YoungModulus) > dtol) return false;
            }
            if ((object)param1 == null && (object)param2 != null) return false;
            if ((object)param1 != null && (object)param2 == null) return false;

            return true;
        }

        public static bool operator !=(REXMaterialConcrete param1, REXMaterialConcrete param2)
        {
            if (param1 == param2)   return false;
            return true;
        }
    }
}
