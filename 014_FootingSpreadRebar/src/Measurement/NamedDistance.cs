/*
 * Pairs a name, inherited from NamedElement, with a distance and gives the type value equality:
 * two instances match when their distances differ by no more than 1e-05 and the NamedElement-level
 * comparison also matches, and two nulls match each other.
 */
using System;

namespace Measurement
{
    using FootingReinforcement;

    internal class NamedDistance : NamedElement
    {
        public double distance;
        //constructors
        public NamedDistance()
        {
            Reset();
        }
        /// <summary>
        /// Copies both fields directly, so a null argument throws.
        /// </summary>
        public NamedDistance(NamedDistance cover)
        {
            base.name = cover.name;
            distance = cover.distance;
        }
        public NamedDistance(string name, double distance)
        {
            base.name = name;
            this.distance = distance;
        }
        public override void Reset()
        {
            base.Reset();
            distance = 0;
        }

        public static bool operator ==(NamedDistance a, NamedDistance b)
        {
            if (((object)a != null) && ((object)b != null))
            {
                // For example, 2.000001 and 2.000005 differ by 4e-06, so they pass this check.
                if (Math.Abs(a.distance - b.distance) > 1e-05)
                    return false;
                // Casting both sides resolves the comparison at the NamedElement level rather than
                // recursing into this operator.
                if ((NamedElement)a != (NamedElement)b)
                    return false;
            }
            if (((object)a == null) && ((object)b != null))
                return false;
            if (((object)a != null) && ((object)b == null))
                return false;
            return true;
        }
        public static bool operator !=(NamedDistance a, NamedDistance b)
        {
            if (a == b)
                return false;
            else
                return true;
        }
    }
}
