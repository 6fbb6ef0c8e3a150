/*
 * Holds one vertical point of intersection of a profile: a point plus the length and radius of the
 * vertical curve around it, and the kind of curve. ProfAlign reads these points in sequence, using
 * X differences as running length, to build line, arc and parabola elements.
 */
using System;
using RoadDataModel.Common;

namespace RoadDataModel.Road
{   
    [Serializable]
    public class PVI
    {
        #region enums
        /// <summary>
        /// The type decides which other values are used: Radius only for CircCurve, and Length for
        /// both curve types.
        /// </summary>
        public enum PVIType
        {
            line = 0,
            CircCurve = 1,
            ParaCurve = 2
        }
        #endregion

        #region ctor

        /// <summary>
        /// A new PVI is a plain line break point at a new SpaceXYZ, with zero length and radius.
        /// </summary>
        public PVI()
        {
            PviPoint = new SpaceXYZ();
            Type = PVIType.line;
        }

        #endregion

        #region private fields

        private SpaceXYZ _PviPoint;
        private double _Length;
        private double _Radius;
        private PVIType _Type;

        #endregion

        #region public members

        /// <summary>
        /// Gets the PVI Point
        /// </summary>
        public SpaceXYZ PviPoint
        {
            get { return _PviPoint; }
            set { _PviPoint = value; }
        }        

        /// <summary>
        /// Gets the Length of the vertical curve
        /// </summary>
        public double Length
        {
            get { return _Length; }
            set { _Length = value; }
        }
        
        /// <summary>
        /// Gets the radius of the vertical curve
        /// </summary>
        public double Radius
        {
            get { return _Radius; }
            set { _Radius = value; }
        }

        /// <summary>
        /// Gets the Type of the PVI ( Point of Intersection )
        /// </summary>
        public PVIType Type
        {
            get { return _Type; }
            set { _Type = value; }
        }

        #endregion

        #region PVI Members

        /// <summary>
        /// The text shows only the values that matter for the type: radius and length for a
        /// circular curve, length for a parabola, the point alone for a line.
        /// </summary>
        public override String ToString()
        {
            switch (Type)
            {
                case PVIType.line:
                    return "PVI " + PviPoint.X + " " + PviPoint.Y;
                case PVIType.CircCurve:
                    return "PVI CircCurve" + PviPoint.X + " " + PviPoint.Y + ", radius: " + Radius + ", length:" + Length;
                case PVIType.ParaCurve:
                    return "PVI ParaCurve" + PviPoint.X + " " + PviPoint.Y + ", length:" + Length;
                // Reached by any integer cast to PVIType outside the three named values.
                default:
                    return "PVI " + PviPoint.X + " " + PviPoint.Y;
            }
        }

        #endregion
    }
}
