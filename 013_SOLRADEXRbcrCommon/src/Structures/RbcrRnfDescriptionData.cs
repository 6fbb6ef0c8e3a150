using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Class descibinb data that will be in btd sheet
    /// </summary>
    public class RbcrRnfDescriptionData
    {
        #region Constructors
        /// <summary>
        /// Column flags start with description, position, number, diameter and steel turned on, and
        /// text placed to the right.
        /// </summary>
        protected int ObjShapeId;
        protected bool ObjHaveDescription = true;
        protected bool ObjHavePosition = true;
        protected int ObjPosition;
        protected bool ObjPositionCount = true;
        protected bool ObjHaveNumber = true;
        protected string ObjComment = "";
        protected int ObjNumber;
        protected bool ObjForceNumber;
        protected bool ObjHaveSpacing;
        protected double ObjSpacing;
        protected bool ObjForceSpacing;
        protected bool ObjHaveComment;
        protected bool ObjHaveDiameter = true;
        protected bool ObjHaveLength;
        protected double ObjLength;
        protected bool ObjForceLength;
        protected bool ObjHaveSteel = true;
        protected bool ObjHaveShape;
        protected bool ObjHaveSegDesc;
        protected ERbcrSide ObjTextPlacement = ERbcrSide.Right;
        protected double ObjTabletAngle;
        protected int ObjLapBarSegment;
        /// <summary>
        /// Empty constructor
        /// </summary>
        public RbcrRnfDescriptionData()
        {
            // Throws if the shape column default cannot be read from the style preferences.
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
                // The shape column default comes from the active shape description style, not from
                // a constant.
                HaveShape = RbcrPref.Style.ShapeDescription.isShape;
                return true;
            }
            catch
            {
                // Sets the error code before returning false, so the thrown exception carries
                // CanNotCreateObject.
                RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }
        #endregion // Constructors

        #region Properties
        /// <summary>
        /// Description line uses shape description reference
        /// </summary>
        public int ShapeId { get { return ObjShapeId; } set { if (value != 0) ObjShapeId = value; } }

        /// <summary>
        /// Description line has description column
        /// </summary>
        public bool HaveDescription { get { return ObjHaveDescription; } set { ObjHaveDescription = value; } }

        /// <summary>
        /// Description line has position column
        /// </summary>
        public bool HavePosition { get { return ObjHavePosition; } set { ObjHavePosition = value; } }

        /// <summary>
        /// Position number
        /// </summary>
        public int Position { get { return ObjPosition; } set { if (value > 0) ObjPosition = value; } }

        /// <summary>
        /// If position must be the same then false, 
        /// if position denote every position of set to be different then true
        /// </summary>
        public bool PositionCount { get { return ObjPositionCount; } set { ObjPositionCount = value; } }

        /// <summary>
        /// Description line has number column
        /// </summary>
        public bool HaveNumber { get { return ObjHaveNumber; } set { ObjHaveNumber = value; } }

        /// <summary>
        /// Number of bars in shape set
        /// </summary>
        public int Number { get { return ObjNumber; } set { if (value > 0) ObjNumber = value; } }

        /// <summary>
        /// Number value is forced
        /// </summary>
        public bool ForceNumber { get { return ObjForceNumber; } set { ObjForceNumber = value; } }

        /// <summary>
        /// Description line has spacing column
        /// </summary>
        public bool HaveSpacing { get { return ObjHaveSpacing; } set { ObjHaveSpacing = value; } }

        /// <summary>
        /// Spacing value of the set
        /// </summary>
        public double Spacing { get { return ObjSpacing; } set { ObjSpacing = value; } }

        /// <summary>
        /// Spacing value is forced
        /// </summary>
        public bool ForceSpacing { get { return ObjForceSpacing; } set { ObjForceSpacing = value; } }

        /// <summary>
        /// Description line has comment column
        /// </summary>
        public bool HaveComment { get { return ObjHaveComment; } set { ObjHaveComment = value; } }

        /// <summary>
        /// Comment that user want commented
        /// </summary>
        public string Comment { get { return ObjComment; } set { ObjComment = value; } }

        /// <summary>
        /// Description line has diameter column
        /// </summary>
        public bool HaveDiameter { get { return ObjHaveDiameter; } set { ObjHaveDiameter = value; } }

        /// <summary>
        /// Description line has length column
        /// </summary>
        public bool HaveLength { get { return ObjHaveLength; } set { ObjHaveLength = value; } }

        /// <summary>
        /// Length of the bar
        /// </summary>
        public double Length { get { return ObjLength; } set { if (value > RbcrGeom.EpsylonPoint) ObjLength = value; } }

        /// <summary>
        /// Lenth value is forced
        /// </summary>
        public bool ForceLength { get { return ObjForceLength; } set { ObjForceLength = value; } }

        /// <summary>
        /// Description line has steel column
        /// </summary>
        public bool HaveSteel { get { return ObjHaveSteel; } set { ObjHaveSteel = value; } }

        /// <summary>
        /// Description line has shape column
        /// </summary>
        public bool HaveShape { get { return ObjHaveShape; } set { ObjHaveShape = value; } }

        /// <summary>
        /// Description line has segment column
        /// </summary>
        public bool HaveSegmentDescription { get { return ObjHaveSegDesc; } set { ObjHaveSegDesc = value; } }

        /// <summary>
        /// Angle of the tablet
        /// </summary>
        public double TabletAngle { get { return ObjTabletAngle; } set { ObjTabletAngle = value; } }

        /// <summary>
        /// Position of the description text
        /// </summary>
        public ERbcrSide TextPlacement { get { return ObjTextPlacement; } set { ObjTextPlacement = value; } }

        /// <summary>
        /// Integer value for text placemet
        /// </summary>
        public int TextPlacementIndex
        {
            // Right maps to 3, Left maps to -1, and every other side, including the default
            // branch, maps to 1.
            get
            {
                if (TextPlacement == ERbcrSide.Right)
                    return 3;
                if (TextPlacement == ERbcrSide.Left)
                    return -1;
                return 1;
            }
        }

        /// <summary>
        /// If type of reinforcement is lapbar then segment is valid
        /// </summary>
        public int LapBarSegment { get { return ObjLapBarSegment; } set { if (value >= 0) ObjLapBarSegment = value; } }
        #endregion // Properties
    }
}
