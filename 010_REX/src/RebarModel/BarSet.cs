/*
 * Stores a named bar set: its name as the inherited text value, a bar diameter, and an ordered
 * list of RebarBend entries. Constructors build the set from parts or from another BarSet. The ==
 * operator treats two sets as equal when the text, the diameter within 0.00001, the count and each
 * bar in order all match.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace RebarModel
{
    #region  Class BarSet
    internal class BarSet : TextValues.TextValue
    {
        /// <summary>
        /// Order matters, because equality compares bars by position.
        /// </summary>
        private List<GroupedUnitModel.RebarBend> bars;
        private double diameter;

        public BarSet()
        {
            bars = new List<GroupedUnitModel.RebarBend>();
            // The list is created before Reset runs, because Reset calls bars.Clear.
            this.Reset();
        }

        public BarSet(BarSet Bar)
        {
            // The copy keeps Bar's name, its diameter and a new RebarBend built from each of its
            // bars, in the same order.
            this.SetValue(Bar.GetValue());
            bars = new List<GroupedUnitModel.RebarBend>();
            this.diameter = Bar.Diameter();

            for (int i = 0; i < Bar.Count(); i++)
            {
                GroupedUnitModel.RebarBend Paramater = new GroupedUnitModel.RebarBend(Bar.GetBar(i));
                this.bars.Add(Paramater);
            }
        }

        public BarSet(string name, double Diam)
        {
            this.SetValue(name);
            this.diameter = Diam;
            bars = new List<GroupedUnitModel.RebarBend>();
        }

        public BarSet(string name, double Diam, GroupedUnitModel.RebarBend parameter)
        {
            this.SetValue(name);
            this.diameter = Diam;
            bars = new List<GroupedUnitModel.RebarBend>();
            // A null bend gives an empty set instead of adding a null entry.
            if (null != parameter)
            {
                this.bars.Add(parameter);
            }
        }

        public BarSet(string name, double Diam, double bendDiam, double bendHookDiam,
        double bendStirrupDiameter, Materials.MaterialRecord material)
        {
            this.SetValue(name);
            this.diameter = Diam;
            bars = new List<GroupedUnitModel.RebarBend>();
            GroupedUnitModel.RebarBend param = new GroupedUnitModel.RebarBend(bendDiam,
                bendHookDiam, bendStirrupDiameter, material);
            // The set starts with exactly one bend, built from the three bend diameters and the
            // material.
            this.bars.Add(param);
        }

        public override void Reset()
        {
            
            // The base text value is reset first, then the bars and the diameter, which ends at
            // 0.0.
            base.Reset();
            bars.Clear();
            diameter = 0.0;
        }


        public void AddBar(GroupedUnitModel.RebarBend a)
        {
            // Nothing is checked here, so null or repeated bends are appended as given.
            bars.Add(a);
        }

        public int Count()
        {
            return bars.Count;
        }

        public GroupedUnitModel.RebarBend GetBar(int a)
        {
            // An index out of range, for example 3 in a set of 2, returns a new default RebarBend
            // that is not stored in the set.
            if (a >= 0 && a < bars.Count)
            {
                return bars[a];
            }
            return new GroupedUnitModel.RebarBend();
        }

        public int IndexOfBar(GroupedUnitModel.RebarBend a)
        {
            for (int i = 0; i < bars.Count; i++)
            {
                // Comparison uses RebarBend's == operator; the first match wins, and -1 means not
                // found.
                if (bars[i] == a)
                    return i;
            }
            return -1;
        }

        public ReadOnlyCollection<GroupedUnitModel.RebarBend> Bars()
        {
            // A read-only view over the live list, so bars added later through AddBar show up in
            // it.
            return bars.AsReadOnly();
        }

        public  double Diameter()
        {
            return diameter;
        }

        public void Diameter(double a)
        {
            diameter = a;
        }

        
        public static bool operator == (BarSet a, BarSet b)
        {
	        // With this tolerance, 12.0 and 12.000005 count as equal, while 12.0 and 12.0001 do
	        // not.
	        const double d = 0.00001;

	        // The casts to object stop this check from calling this operator again.
	        if (null != (object)a && null != (object)b)
	        {
		        if ((TextValues.TextValue)a != (TextValues.TextValue)b)
			        return false;

		        if (System.Math.Abs(a.Diameter()  - b.Diameter() ) > d)
			        return false;

		        if (a.Count()  != b.Count() )
			        return false;

		        // The same bars in a different order make the sets unequal.
		        for(int i=0; i<a.Count() ; i++)
			        if (a.GetBar (i) != b.GetBar (i))
				        return false;
	        }

	        if (null == (object)a && null != (object)b)
		        return false;

	        if (null != (object)a && null == (object)b)
		        return false;

	        // Two nulls reach this line and count as equal.
	        return true;
        }

        public static bool operator !=(BarSet a, BarSet b)
        {
            // Defined as the exact negation of ==, so the two operators always agree.
            if (a == b)
                return false;

            return true;
        }

    }
    #endregion
}
