/*
 * Pairs a curve with optional analytical data for an owning element. It passes the element to the
 * BExtensionChildObject base, and both values stay read-only after construction.
 */
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Bridge.Analytical
{
    public class BAnalyticalCurve : BExtensionChildObject<BElement>
    {
        private readonly BCurve _curve;
        private readonly object _analyticalData;

        public BAnalyticalCurve(BElement element, BCurve curve, object analyticalData = null):
            base(element)
        {
            _curve = curve;
            _analyticalData = analyticalData;
        }

        static BAnalyticalCurve()
        {
        }

        public override string ToString()
        {
            // When AnalyticalData is null, this string is null and the concatenation treats it as
            // empty, so the text is the curve alone. Otherwise, data 12 gives the curve text, a
            // space, then "12". A null curve with no data yields an empty string.
            string analyticalDataText = AnalyticalData != null ? " " + AnalyticalData : null;
            string analyticalCurveText = Curve + analyticalDataText;
            return analyticalCurveText;
        }

        /// <summary>
        /// Gets the curve
        /// </summary>
        public BCurve Curve
        {
            get { return _curve; }
        }

        /// <summary>
        /// Gets the analytical data
        /// </summary>
        public object AnalyticalData
        {
            get { return _analyticalData; }
        }
    }
}
