/*
 * Holds a named, labelled number and compares two instances by name, label and value, allowing a
 * small tolerance on the value.
 */
using System;

namespace App.Labels
{
    class LabeledValue
    {
        string name;
        string label;
        double value;

        public LabeledValue() {
		}

		public LabeledValue(LabeledValue source) {
            name = source.GetName();
            label = source.GetLabel();
            value = source.GetValue();
		}

        public string GetName()
        {
            return name;
        }
        internal void SetName(string a)
        {
            name = a;
        }
        public string GetLabel()
        {
            return label;
        }
        internal void SetLabel(string a)
        {
            label = a;
        }

        public double GetValue()
        {
            return value;
        }

        internal void SetValue(double a)
        {
            value = a;
        }

        public static bool operator ==(LabeledValue a, LabeledValue b)
        {
            // Two values are equal only when both are non-null, their names and labels match
            // exactly and their values differ by less than 0.002. For example, 1.000 and 1.0019
            // match, but 1.000 and 1.002 do not. Two null operands therefore compare unequal.
            double c = 0.002;
            if (!ReferenceEquals(a, null) && !ReferenceEquals(b, null) && Math.Abs(b.GetValue() - a.GetValue()) < c && b.GetLabel() == a.GetLabel() && b.GetName() == a.GetName())
            {
                return true;
            }
            return false;
        }

        public static bool operator !=(LabeledValue a, LabeledValue b)
        {
            return ReferenceEquals(a, null) || ReferenceEquals(b, null) || !(a == b);
        }

        public override bool Equals(object a)
        {
            try
            {
                // A non-LabeledValue argument makes the cast throw, and the catch turns that into
                // false. A null argument casts to null, and the operator then yields false.
                LabeledValue b = (LabeledValue)a;
                return this == b;
            }
            catch
            {
                return false;
            }
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
