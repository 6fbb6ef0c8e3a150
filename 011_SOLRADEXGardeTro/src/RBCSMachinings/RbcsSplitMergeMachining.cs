using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    public class RbcsSplitMergeMachining : RbcsMachining
    {
        /// <summary>
        /// SplDist, NumSegment and SplitPoint are stored independently; the class neither derives
        /// one from the others nor checks them. SplitPoint is null until set.
        /// </summary>
        private double splDist;
        private int numSegment;
        private Point3d splitPoint;
        /// <summary>
        /// Construct a RbcsSplitMergeMachining.
        /// </summary>
        public RbcsSplitMergeMachining() { }
        /// <summary>
        /// Gets or sets the split distance.
        /// </summary>
        public double SplDist{ get { return splDist; } set { splDist = value; } }
        /// <summary>
        /// Gets or sets the number of segments.
        /// </summary>
        public int NumSegment{ get { return numSegment; } set { numSegment = value; } }
        /// <summary>
        /// Gets or sets the split point.
        /// </summary>
        public Point3d SplitPoint{ get { return splitPoint; } set { splitPoint = value; } }
    }
}
