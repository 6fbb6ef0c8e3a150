using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Analytical
{
    /// <summary>
    /// An analytical node on a bridge element: a point, the side of the element it lies on, and
    /// optional data of any type. All of these are fixed at construction.
    /// </summary>
    public class BAnalyticalPoint : BExtensionChildObject<BElement>
    {
        private readonly BXyz _point;
        private readonly object _analyticalData;
        private readonly BElementSide _side;

        /// <summary>
        /// Initializes a new instance of the BAnalyticalPoint type.
        /// </summary>
        /// <param name="element">A BElement type object</param>
        /// <param name="point">
        /// A point representing a node
        /// </param>
        /// <param name="side">
        /// A side of an element where the node is located
        /// </param>
        /// <param name="analyticalData">
        /// Analytical data
        /// </param>
        public BAnalyticalPoint(BElement element, BXyz point, BElementSide side, object analyticalData = null)
            : base(element)
        {
            _point = point;
            _side = side;
            _analyticalData = analyticalData;
        }

        static BAnalyticalPoint()
        {
        }

        /// <summary>
        /// Converts the current property value to a
        /// textual representation.
        /// </summary>
        public override string ToString()
        {
            // Side is not part of the text, so two points that differ only in side give the same
            // string. With no data, only the point is shown.
            string analyticalDataText = AnalyticalData != null ? " " + AnalyticalData : null;
            string analyticalNodeText = Point + analyticalDataText;
            return analyticalNodeText;
        }

        #region Properties...

        /// <summary>
        /// Gets the point
        /// </summary>
        public BXyz Point
        {
            get { return _point; }
        }

        /// <summary>
        /// Gets the analytical data
        /// </summary>
        public object AnalyticalData
        {
            get { return _analyticalData; }
        }

        /// <summary>
        /// Gets the side
        /// </summary>
        public BElementSide Side
        {
            get { return _side; }
        }

        #endregion
    }
}
