/*
 * Stores a material's kind, name, Poisson ratio, thermal expansion coefficient and density, and
 * compares two records field by field. The parameterless constructor starts from a Poisson ratio
 * of 0.2 and a thermal expansion of 1.82e-5. Reset clears the name and zeroes all three numbers,
 * leaving the kind unchanged. Equality needs the same kind, names where one is a prefix of the
 * other, and each number within an absolute 1e-5.
 */
using System;
using App.Families;

namespace Materials {
    internal class MaterialRecord {
        /// <summary>
        /// Protected rather than private, so derived material types can set the kind; this class
        /// offers no setter for it.
        /// </summary>
        protected FamilyKind MaterialType;

        private string name;

        private double poissonRatio;

        private double thermalExpansion;

        private double density;

        public MaterialRecord() {
            MaterialType = FamilyKind.Language;
            name = "";
            poissonRatio = 0.2;
            thermalExpansion = 1.82e-5;
            density = 0.0;
        }

        /// <summary>
        /// With a null argument nothing is assigned, so the fields keep their type defaults (name
        /// null, numbers 0), not the values the parameterless constructor sets.
        /// </summary>
        public MaterialRecord(MaterialRecord Material) {
            if (null != Material) {
                MaterialType = Material.GetMaterialType();
                name = Material.GetName();
                poissonRatio = Material.GetPoissonRatio();
                thermalExpansion = Material.GetThermalExpansion();
                density = Material.GetDensity();
            }
        }

        public FamilyKind GetMaterialType() {
            return MaterialType;
        }

        public string GetName() {
            return name;
        }

        public void SetName(string value) {
            name = value;
        }

        public double GetPoissonRatio() {
            return poissonRatio;
        }

        public void SetPoissonRatio(double value) {
            poissonRatio = value;
        }

        public double GetThermalExpansion() {
            return thermalExpansion;
        }

        public void SetThermalExpansion(double value) {
            thermalExpansion = value;
        }

        public double GetDensity() {
            return density;
        }

        public void SetDensity(double value) {
            density = value;
        }

        /// <summary>
        /// Virtual, so derived types can clear their own fields as well; the Poisson ratio goes to
        /// 0.0 here, not the constructor's 0.2.
        /// </summary>
        public virtual void Reset() {
            name = "";
            poissonRatio = 0.0;
            thermalExpansion = 0.0;
            density = 0.0;
        }

        public static bool operator ==(MaterialRecord a, MaterialRecord b) {
            if (null != (object)a && null != (object)b) {
                if (a.GetMaterialType() != b.GetMaterialType()) {
                    return false;
                }

                if (!CompareNames(a.GetName(), b.GetName())) {
                    return false;
                }

                if (Math.Abs(a.GetPoissonRatio() - b.GetPoissonRatio()) > 1.0E-5) {
                    return false;
                }

                // The tolerance is absolute, not relative: thermal expansions of 1.2e-5 and
                // 1.82e-5 differ by 6.2e-6 and pass this check.
                if (Math.Abs(a.GetThermalExpansion() - b.GetThermalExpansion()) > 1.0E-5) {
                    return false;
                }

                if (Math.Abs(a.GetDensity() - b.GetDensity()) > 1.0E-5) {
                    return false;
                }
            }

            // Both null compare equal and exactly one null compares unequal; the object casts keep
            // these tests from calling this operator again.
            if (null == (object)a && null != (object)b) {
                return false;
            }

            if (null != (object)a && null == (object)b) {
                return false;
            }

            return true;
        }

        public static bool operator !=(MaterialRecord a, MaterialRecord b)
        {
            if (a == b) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Cuts the longer name to the shorter one's length and compares with ordinal,
        /// case-sensitive string equality. Names of equal length must match exactly, "B500" matches
        /// "B500B", and an empty name matches any name.
        /// </summary>
        private static bool CompareNames(string first, string second) {
            int firstLength = first.Length;
            int secondLength = second.Length;
            if (firstLength <= secondLength) {
                string prefix = second.Substring(0, firstLength);
                return prefix == first;
            } else if (firstLength > secondLength) {
                string prefix = first.Substring(0, secondLength);
                return prefix == second;
            }

            return false;
        }
    }
}
