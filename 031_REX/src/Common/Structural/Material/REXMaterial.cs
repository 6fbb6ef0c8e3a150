/*
 * Holds the properties shared by all structural materials (a type tag, name, Poisson ratio,
 * thermal expansion and unit weight) and defines value equality for them. The concrete, steel and
 * wood subclasses call the overridden Clear from their default constructors. They also reuse the
 * == operator here through a cast before comparing their own fields.
 */
using System;
using System.Xml.XPath;
using System.Windows.Forms;            

namespace REX.Common.Structural.Material
{
    using Math = System.Math;
    /// <summary>
    /// Represents a Material object and its properties.
    /// </summary>
    internal class REXMaterial
    {
        protected REXTypeMaterial m_Type;
        private string m_Name;
        private double m_PoissonRatio;
        private double m_ThermalExpansion;
        private double m_UnitWeight;

        /// <summary>
        /// New instances start as OTHER with Poisson ratio 0.2 and thermal expansion 0.0000182.
        /// Derived default constructors replace these values because they call Clear afterwards.
        /// </summary>
        public REXMaterial()
        {
            this.m_Type = REXTypeMaterial.OTHER;
            this.m_Name = "";
            this.m_PoissonRatio = 0.2;
            this.m_ThermalExpansion = 0.0000182;
            this.m_UnitWeight = 0.0;
        }

        /// <summary>
        /// With a null argument no field is set, so Type keeps the default REXTypeMaterial value,
        /// Name is null and the numbers are 0.
        /// </summary>
        public REXMaterial(REXMaterial Material)
        {
            if (Material != null)
            {
                this.m_Type = Material.Type;
                this.m_Name = Material.Name;
                this.m_PoissonRatio = Material.PoissonRatio;
                this.m_ThermalExpansion = Material.ThermalExpansion;
                this.m_UnitWeight = Material.UnitWeight;
            }
        }

        #region Properties

        public REXTypeMaterial Type
        {
            get { return this.m_Type; }
        }

        public String Name
        {
            get { return this.m_Name; }
            set { this.m_Name = value; }
        }

        public double PoissonRatio
        {
            get { return this.m_PoissonRatio; }
            set { this.m_PoissonRatio = value; }
        }

        public double ThermalExpansion
        {
            get { return this.m_ThermalExpansion; }
            set { this.m_ThermalExpansion = value; }
        }

        public double UnitWeight
        {
            get { return this.m_UnitWeight; }
            set { this.m_UnitWeight = value; }
        }

        #endregion

        #region Interface

        /// <summary>
        /// Clear leaves m_Type unchanged, so a cleared material keeps its kind.
        /// </summary>
        public virtual void Clear()
        {
            this.m_Name = "";
            this.m_PoissonRatio = 0.0;
            this.m_ThermalExpansion = 0.0;
            this.m_UnitWeight = 0.0;

        }

        /// <summary>
        /// Numeric fields count as equal within an absolute difference of 0.00001, so unit weights
        /// 25.0 and 25.000004 match. Two null references compare equal, while one null against a
        /// non-null does not.
        /// </summary>
        public static bool operator ==(REXMaterial param1, REXMaterial param2)
        {
            double dtol = 0.00001;
            if ((object)param1 != null && (object)param2 != null)
            {
                if (param1.Type != param2.Type)             return false;
                if (!CompareName(param1.Name, param2.Name)) return false;
                if (System.Math.Abs(param1.PoissonRatio - param2.PoissonRatio) > dtol) return false;
                if (System.Math.Abs(param1.ThermalExpansion - param2.ThermalExpansion) > dtol) return false;
                if (System.Math.Abs(param1.UnitWeight - param2.UnitWeight) > dtol) return false;
            }
            if ((object)param1 == null && (object)param2 != null) return false;
            if ((object)param1 != null && (object)param2 == null) return false;

            return true;
        }

        /// <summary>
        /// Defined as the negation of ==, so it keeps the same tolerance and prefix name rule.
        /// </summary>
        public static bool operator !=(REXMaterial param1, REXMaterial param2)
        {
            if (param1 == param2)   return false;
            return true;
        }

        #endregion

        #region Private

        /// <summary>
        /// Names match when the shorter one is a prefix of the longer one. "C25" and "C25/30" are
        /// equal, "C25" and "C30" are not, and an empty name matches any name.
        /// </summary>
        private static bool CompareName(string strMain, string strToCompare)
        {
            int lmain = strMain.Length;
            int lcompare = strToCompare.Length;

            if (lmain <= lcompare)
            {
                string strTmp = strToCompare.Substring(0, lmain);
                return (strTmp == strMain);
            }
            else if (lmain > lcompare)
            {
                string strTmp = strMain.Substring(0, lcompare);
                return (strTmp == strToCompare);
            }

            return false;
        }

        #endregion

      
    }
}
