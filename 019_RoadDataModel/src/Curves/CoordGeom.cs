/*
 * Abstract base for alignment elements, holding start and end points, start and end stations, and
 * a stored Length that subclasses set directly or derive through CalculateLength.
 */
using System;

using RoadDataModel.Common;

namespace RoadDataModel.Curves
{
    [Serializable()]
    public abstract class CoordGeom
    {
        /// <summary>
        /// Station at the element start; the subclass constructors set EndLength to StartLength
        /// plus Length.
        /// </summary>
        public double StartLength
        {
            get;
            set;
        }
        public double EndLength
        {
            get;
            set;
        }

        public SpaceXYZ StartPoint
        {
            get;
            set;
        }
        public SpaceXYZ EndPoint
        {
            get;
            set;
        }

        public double Length
        {
            get;
            set;
        }

        public abstract double[] GetTangentParameters(SpaceXYZ point);
        public abstract double CalculateLength();
        public abstract void Move(SpaceXYZ movementVector);
    }
}
