using System.Linq;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;

namespace SOLRADEX.RbcrCommon.Types
{
    /// <summary>
    /// It is used to record the boundary of the entity.
    /// </summary>
    public class RbcrBoundary
    {
        #region private member
        private RbcrPoint min;
        private RbcrPoint max;
        private RbcrPoint mid;
        private Rbcr3DItem dim;
        #endregion

        #region public access
        /// <summary>
        /// It creates an empty boundary.
        /// </summary>
        public RbcrBoundary()
        { }

        /// <summary>
        /// It represents the information of two point, such as max point and min point.
        /// </summary>
        /// <param name="point1"> The cordinates for one point </param>
        /// <param name="point2"> The cordinates for the other point </param>
        public RbcrBoundary(RbcrPoint point1, RbcrPoint point2)
        {
            if (!Set(point1, point2))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
        }
        /// <summary>
        /// It represents the Max coordinate of Point values in X,Y and Z(XMax, YMax, ZMax).
        /// </summary>
        public RbcrPoint Max
        {
            get { return max; }
        }

        /// <summary>
        /// It represents the Min coordinate of Point values in X,Y and Z(XMin, YMin, ZMin).
        /// </summary>
        public RbcrPoint Min
        {
            get { return min; }
        }

        /// <summary>
        /// It represents the dimensions of the boundary in X, Y and Z (Max - Min).
        /// </summary>
        public Rbcr3DItem Dim
        {
            get { return dim; }
        }

        /// <summary>
        /// It represents the mean Point value,(xMax + xMin) / 2; (yMax + yMin) / 2, (zMax + zMin) / 2.
        /// </summary>
        public RbcrPoint Mid
        {
            get { return mid; }
        }

        /// <summary>
        /// It is used to initialize the boundary.
        /// </summary>
        /// <param name="point1"> The coordinate for one point</param>
        /// <param name="point2" > The coordinate for the other point</param>
        /// <returns></returns>
        public bool Set(RbcrPoint point1, RbcrPoint point2)
        {
            // The Rbcr3DItem cast routes the null test through the overloaded == operator.
            if (null == ((Rbcr3DItem)point1) || null == ((Rbcr3DItem)point2))
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // The boundary is grown to take in both points, starting from whatever it already
            // holds. Call Clear first to start from scratch.
            if (!Update(point1))
                return false;
            return Update(point2);
        }

        /// <summary>
        /// It is used to match up the boundary with the boundary of the object that includes some entities.
        /// </summary>
        /// <param name="point"></param>
        /// <returns></returns>
        public bool Update(RbcrPoint point)
        {
            if (null == ((Rbcr3DItem)point))
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Grows the box one axis at a time. For example, adding (5, 0, 0) to a box from (0, 0,
            // 0) to (2, 2, 2) gives max (5, 2, 2) and min unchanged.
            max = RbcrPoint.Max(max, point);
            min = RbcrPoint.Min(min, point);
            // Dim and Mid are recomputed after every update. For example, min (0, 0, 0) and max
            // (4, 2, 0) give dim (4, 2, 0) and mid (2, 1, 0).
            dim = max - min.asVector();
            mid = new RbcrPoint(min + (0.5 * dim.asVector()));

            return true;
        }

        /// <summary>
        /// It is used to clear the boundary before recalculate.
        /// </summary>
        /// <returns></returns>
        public bool Clear()
        {
            // All four fields are reset together, so the next Update starts a new box.
            max = null;
            min = null;
            dim = null;
            mid = null;
            return true;
        }
        #endregion
    }
}
