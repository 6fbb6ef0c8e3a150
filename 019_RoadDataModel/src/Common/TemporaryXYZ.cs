/*
 * Serializable holder of a point with planar X and Y and an optional height Z; the parameterless
 * constructor puts the point at the origin with no height.
 */
using System;


namespace RoadDataModel.Common
{
    [Serializable()]
    public class TemporaryXYZ
    {

        #region Constructors
        public TemporaryXYZ()
        {
            X = 0;
            Y = 0;
            // Null marks a missing height rather than a height of zero.
            Z = null;
        }

        public TemporaryXYZ(double x, double y, double? z)
        {
            X = x;
            Y = y;
            Z = z;
        }
        #endregion

        #region Properties
        public double X
        {
            get;
            set;
        }
        public double Y
        {
            get;
            set;
        }
        public double? Z
        {
            get;
            set;
        }
        #endregion
    }
}
