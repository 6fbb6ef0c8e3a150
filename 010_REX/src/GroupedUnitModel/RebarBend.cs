/*
 * Holds the bend diameter, hook bend diameter, stirrup diameter and material of a reinforcing bar
 * bend, with a get/set pair for each. The copy constructor copies the material through the copy
 * constructor of its runtime type, so a copied bend does not share its material with the source.
 * The four-value constructor and SetMaterial store the given reference as is. Equality compares
 * the bend and hook diameters within 1e-5 and compares materials with MaterialRecord's own
 * equality operator.
 */
using System;
using Materials;
using SteelData;

namespace GroupedUnitModel {
    internal class RebarBend {
        private double bendDiameter;

        private double bendHookDiameter;

        private double stirrupDiameter;

        private MaterialRecord material;

        public RebarBend() {
            bendDiameter = 0.0;
            bendHookDiameter = 0.0;
            stirrupDiameter = 0.0;
            material = new MaterialRecord();
        }

        public RebarBend(RebarBend BarParam) {
            bendDiameter = BarParam.GetBendDiameter();
            bendHookDiameter = BarParam.GetBendHookDiameter();
            stirrupDiameter = BarParam.GetStirrupDiameter();
            // The type checks below run in the order MaterialData, SteelMaterial,
            // ReinforcementMaterial, so a material matching more than one of these casts is copied
            // by the first match.
            ReinforcementMaterial a = BarParam.GetMaterial() as ReinforcementMaterial;
            SteelMaterial b = BarParam.GetMaterial() as SteelMaterial;
            MaterialData c = BarParam.GetMaterial() as MaterialData;
            if (null != c) {
                material = new MaterialData(c);
            } else if (null != b) {
                material = new SteelMaterial(b);
            } else if (null != a) {
                material = new ReinforcementMaterial(a);
            } else {
                // A null material gives a MaterialRecord with default fields, not a null material.
                material = new MaterialRecord(BarParam.GetMaterial());
            }
        }

        /// <summary>
        /// The material is stored by reference, so later changes made through the caller's object
        /// show up in this bend.
        /// </summary>
        public RebarBend(double bendDiam, double bendHookDiam, double bendStirrupDiameter, MaterialRecord material) {
            bendDiameter = bendDiam;
            bendHookDiameter = bendHookDiam;
            stirrupDiameter = bendStirrupDiameter;
            this.material = material;
        }

        public MaterialRecord GetMaterial() {
            return material;
        }

        public void SetMaterial(MaterialRecord value) {
            material = value;
        }

        public double GetBendDiameter() {
            return bendDiameter;
        }

        public void SetBendDiameter(double value) {
            bendDiameter = value;
        }

        public double GetBendHookDiameter() {
            return bendHookDiameter;
        }

        public void SetBendHookDiameter(double value) {
            bendHookDiameter = value;
        }

        public double GetStirrupDiameter() {
            return stirrupDiameter;
        }

        public void SetStirrupDiameter(double value) {
            stirrupDiameter = value;
        }

        public static bool operator ==(RebarBend a, RebarBend b)
        {
            // The casts to object make these null tests use reference comparison instead of
            // calling this operator again. Example: bend diameters of 12.0 and 12.000008 differ by
            // 8e-6, which is within 1e-5, so that check passes.
            if (null != (object)a && null != (object)b) {
                if (Math.Abs(a.GetBendDiameter() - b.GetBendDiameter()) > 1.0E-5) {
                    return false;
                }

                if (Math.Abs(a.GetBendHookDiameter() - b.GetBendHookDiameter()) > 1.0E-5) {
                    return false;
                }

                // Uses MaterialRecord's equality operator, which compares names by prefix and numbers
                // within 1e-5.
                if (a.GetMaterial() != b.GetMaterial()) {
                    return false;
                }
            }

            // Two null bends fall through every check and compare equal, while exactly one null
            // gives false.
            if (null == (object)a && null != (object)b) {
                return false;
            }

            if (null != (object)a && null == (object)b) {
                return false;
            }

            return true;
        }

        public static bool operator !=(RebarBend a, RebarBend b)
        {
            // Defined as the negation of ==, so it keeps the same tolerances and null rules.
            if (a == b) {
                return false;
            }

            return true;
        }
    }
}
