/*
 * Pairs a text value inherited from TextValue with a numeric distance. Equality compares the
 * distance within a tolerance of 1E-05 and the text through the base type's comparison.
 */
using System;
using TextValues;

namespace CoverModel
{
    internal class CoverDistance : TextValue
    {
        public double Distance;

        public CoverDistance()
        {
            this.Reset();
        }

        public CoverDistance(CoverDistance cover)
        {
            this.SetValue(cover.GetValue());
            this.Distance = cover.Distance;
        }

        public CoverDistance(string name, double distance)
        {
            this.SetValue(name);
            this.Distance = distance;
        }

        public override void Reset()
        {
            base.Reset();
            this.Distance = 0.0;
        }

        public static bool operator ==(CoverDistance a, CoverDistance b)
        {
            if (((object)a != null) && ((object)b != null))
            {
                // Compare the 'important' fields individually
                if (Math.Abs(a.Distance - b.Distance) > 1E-05) return false;
                // The casts make the compiler pick TextValue's != operator instead of recursing
                // into this one. For example, distances 2.000001 and 2.000005 differ by 4E-06, so
                // they pass the distance check and the text decides the result.
                if (((TextValue)a) != ((TextValue)b)) return false;    // Compare the base class field
            }
            else
            {
                // Two null references count as equal, and exactly one null makes them unequal.
                if ((object)a == null && (object)b != null) return false;
                if ((object)a != null && (object)b == null) return false;
            }

            return true;
        }
        public static bool operator !=(CoverDistance a, CoverDistance b)
        {
            if (a == b)
                return false;
            return true;
        }
    }
}
