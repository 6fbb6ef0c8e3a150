/*
 * Holds a label, a code and a weight, and compares records by value: two records are equal when
 * label and code match exactly and the weights differ by less than 0.002. The setters are
 * internal, so only code in the same assembly fills or changes a record. The copy constructor
 * duplicates another record value by value.
 */
using System;

namespace ProfileModels
{
    class ProfileRecord
    {
        #region variables
        private string label;
        private string code;
        private double weight;

        #endregion variables

        #region constructor and destructor

        public ProfileRecord()
        {
        }

        /// <summary>
        /// Copies the three values through the accessors; a null source throws when its first
        /// accessor is called.
        /// </summary>
        public ProfileRecord(ProfileRecord source)
        {
            this.SetLabel(source.Label());
            this.SetCode(source.Code());
            this.SetWeight(source.Weight());
        }

        #endregion constructor and destructor

        #region properties

        public string Label()
        {
            return this.label;
        }

        internal void SetLabel(string a)
        {
            this.label = a;
        }

        public string Code()
        {
            return this.code;
        }

        internal void SetCode(string a)
        {
            this.code = a;
        }

        public double Weight()
        {
            return this.weight;
        }


        internal void SetWeight(double a)
        {
            this.weight = a;
        }

        #endregion properties

        #region equality operators

        public static bool operator ==(ProfileRecord a, ProfileRecord b)
        {
            // Tolerance for weight: 10.000 and 10.0015 compare equal, 10.000 and 10.002 do not;
            // the strings are compared ordinally with ==.
            double num = 0.002;
            // Either operand being null gives false, even when both are null.
            if(!object.ReferenceEquals(a, null) &&
                !object.ReferenceEquals(b, null) &&
                Math.Abs(b.Weight() - a.Weight()) < num &&
                b.Code() == a.Code() &&
                b.Label() == a.Label())
            {
                return true;
            }
            return false;
        }

        public static bool operator !=(ProfileRecord a, ProfileRecord b)
        {
            // Any null operand counts as unequal, in line with the null rule in ==.
            if(object.ReferenceEquals(a, null) || object.ReferenceEquals(b, null) || !(a == b))
            {
                return true;
            }
            return false;
        }

        public override bool Equals(object a)
        {
            // A non-ProfileRecord argument makes the cast throw, which is caught and reported as
            // not equal; a null argument casts without error and then fails the null check in ==.
            try
            {
                ProfileRecord other = (ProfileRecord)a;
                return this == other;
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

        #endregion equality operators

    }
}
