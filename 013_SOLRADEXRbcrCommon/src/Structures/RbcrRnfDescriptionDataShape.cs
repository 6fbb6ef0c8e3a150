using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Class containing data used by btdShape class
    /// </summary>
    public class RbcrRnfDescriptionDataShape
    {
        #region Constructors
        /// <summary>
        /// StyleIndex -1 is the initial value and the setter accepts any value; PositionOnSegment
        /// starts at the middle and AngleOnSegment at pi/4, which is 45 degrees.
        /// </summary>
        protected int ObjStyleIndex = -1;
        protected int ObjSegmentIndex;
        protected double ObjFirstLength;
        protected double ObjFirstDistance;
        protected bool ObjBarTrace = true;
        protected bool ObjReverseSide;
        protected double ObjPositionOnSegment = 0.5;
        protected double ObjAngleOnSegment = Math.PI/4.0;
        protected ERbcrSide ObjPlacement = ERbcrSide.TopRight;
        protected double ObjArrowMultiplier = 3;
        protected bool ObjLastLengthSet;
        protected double ObjLastLength;
        protected RbcrPoint ObjFirstPoint;
        protected RbcrVector ObjFirstVector;
        protected bool ObjSingleVerticalLine;
        protected bool ObjSingleHorizontalLine;

        /// <summary>
        /// Empty constructor
        /// </summary>
        public RbcrRnfDescriptionDataShape()
        {
            // There is nothing that can fail here; the check is kept only to match the other data
            // classes.
            if (!InitializePrivateFields())
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoPrivateFields, RbcrError.Code);
        }
        
        /// <summary>
        /// Initialation of private fields
        /// </summary>
        /// <returns></returns>
        private bool InitializePrivateFields()
        {
            try
            {
                return true;
            }
            catch
            {
                RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }
        #endregion // Constructors

        #region Properties
        /// <summary>
        /// Index of the style for data shapeStyle
        /// </summary>
        public int StyleIndex { get { return ObjStyleIndex; } set { ObjStyleIndex = value; } }

        /// <summary>
        /// Index of the segment that is base for this shape
        /// </summary>
        public int SegmentIndex { get { return ObjSegmentIndex; } set { if (value >= 0) ObjSegmentIndex = value; } }

        /// <summary>
        /// place od shape base on given segment 0= start 1 = end 0.5=middle...
        /// </summary>
        public double PositionOnSegment
        {
            get { return ObjPositionOnSegment; }
            set
            {
                // Values outside the range are clamped, not rejected: -0.2 becomes 0 and 1.7
                // becomes 1.
                if (value < 0)
                    ObjPositionOnSegment = 0;
                else if (value > 1)
                    ObjPositionOnSegment = 1;
                else
                    ObjPositionOnSegment = value;
            }
        }

        /// <summary>
        /// Angle between front segment, 
        /// used when start hook segment will be happening
        /// </summary>
        public double AngleOnSegment { get { return ObjAngleOnSegment; } set { ObjAngleOnSegment = value; } }

        /// <summary>
        /// Arrow length = arrow width * multiplier
        /// </summary>
        public double ArrowMultiplier { get { return ObjArrowMultiplier; } set { ObjArrowMultiplier = value; } }

        /// <summary>
        /// First length of shape, it is measured from ObjFirstDistance
        /// until it will meet with the other segment, if first length is 0 and 
        /// second length is set, and if shape is singleline then it is your length for this segment
        /// </summary>
        public double FirstLength { get { return ObjFirstLength; } set { if (value > 0) ObjFirstLength = value; } }

        /// <summary>
        /// First distance from the base spot 0 it is distance from base segment
        /// </summary>
        public double FirstDistance { get { return ObjFirstDistance; } set { ObjFirstDistance = value; } }


        /// <summary>
        /// Bar trace for bar descriptions
        /// </summary>
        public bool BarTrace { get { return ObjBarTrace; } set { ObjBarTrace = value; } }

        /// <summary>
        /// To revers side of the line or not, also affects on second line
        /// if it is set
        /// </summary>
        public bool ReverseSide { get { return ObjReverseSide; } set { ObjReverseSide = value; } }

        /// <summary>
        /// It defines where will be shape placed 0,1,2 or 3 - index alog with values
        /// </summary>
        public ERbcrSide Placement { get { return ObjPlacement; } set { ObjPlacement = value; } }

        /// <summary>
        /// If it contains last segment
        /// </summary>
        public bool LastLengthSet { get { return ObjLastLengthSet; } set { ObjLastLengthSet = value; } }

        /// <summary>
        /// Length of last segment
        /// </summary>
        public double LastLength { get { return ObjLastLength; } set { ObjLastLength = value; } }

        /// <summary>
        /// First point of this shape 
        /// </summary>
        public RbcrPoint FirstPoint { get { return ObjFirstPoint; } set { ObjFirstPoint = new RbcrPoint(value); } }

        /// <summary>
        /// First vector of this shape normally it is vertical line on the front of base segment
        /// </summary>
        public RbcrVector FirstVector { get { return ObjFirstVector; } set { ObjFirstVector = new RbcrVector(value); } }

        /// <summary>
        /// Indication that shape has just vertical line
        /// </summary>
        public bool SingleVertical { get { return ObjSingleVerticalLine; } set { ObjSingleVerticalLine = value; } }

        /// <summary>
        /// Indication that shape has just horizontal line
        /// </summary>
        public bool SingleHorizontal { get { return ObjSingleHorizontalLine; } set { ObjSingleHorizontalLine = value; } }
        #endregion // Properties
    }
}
