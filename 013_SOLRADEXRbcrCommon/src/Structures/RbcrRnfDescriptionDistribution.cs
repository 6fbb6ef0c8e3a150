/*
 * Draws distribution descriptions through the editor. RbcrRnfDescriptionDistribution creates the
 * description object with a style index and an orientation. It writes the shape reference, insert
 * point and Data attributes, then the tablet position on the entity data, and finalizes.
 * RbcrRnfDescriptionDistributionPoints first opens the referenced shape, marks which of its
 * distribution points are active, and closes it. It then applies forced values through
 * ModifyShapeBar, and only after that runs the base Draw to create the description. Step failures
 * return false; exceptions close any open editor and are rethrown as RbcrException.
 */
using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Class describing distribution description
    /// </summary>
    public class RbcrRnfDescriptionDistribution : RbcrRnfDescription
    {
        #region Constructors
        /// <summary>
        /// Style index written through ED_SetType during Draw and fixed at construction.
        /// </summary>
        protected int ObjStyle;
        /// <summary>
        /// Perpendicular unless changed through Orientation; it is written with
        /// ED_SetDescriptionLineOrientation.
        /// </summary>
        protected ERbcrRnfDescriptionPosition ObjOrientation;
        /// <summary>
        /// Empty construcotr
        /// </summary>
        public RbcrRnfDescriptionDistribution()
            : this(-1)
        {
        }
        /// <summary>
        /// constructor
        /// </summary>
        public RbcrRnfDescriptionDistribution(int styleidx)
        {
            // The parameterless constructor forwards -1, so both constructors end here. A failure
            // throws with the error code set in InitializePrivateFields.
            if (!InitializePrivateFields(styleidx))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoPrivateFields, RbcrError.Code);
        }
        /// <summary>
        /// Initialation of private fields
        /// </summary>
        /// <returns></returns>
        private bool InitializePrivateFields(int styleidx)
        {
            try
            {
                ObjRnfType = eRBCR_OBJ.OBJ_RNFDESCRDSTRB;
                // Default values
                ObjStyle = (styleidx < 0 ? RbcrPref.Style.DistributionDescription.Active : styleidx);
                ObjOrientation = ERbcrRnfDescriptionPosition.Perpendicular;
                return true;
            }
            catch
            {
                // The code is set here so that the constructor's exception reports
                // CanNotCreateObject.
                RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }                       
        #endregion // Constructors

        #region Properties
        /// <summary>
        /// Position of description
        /// </summary>
        public ERbcrRnfDescriptionPosition Orientation { get { return ObjOrientation; } set { ObjOrientation = value; } }
        #endregion // Properties

        #region Public Methods
        /// <summary>
        /// Draws the object
        /// </summary>
        /// <returns>false in case of failure and sets RbcrError</returns>
        public override bool Draw()
        {
            // Declared outside the try so that the catch can close an editor opened before an
            // exception.
            IRbcrDotDbEditor pobjComnEd = null;

            try
            {
                //Create new 
                if (!CreateNewInRbcrEd(out pobjComnEd, out ObjId))
                {
                    return false;
                }
                IRbcrDotData pobjData = pobjComnEd.GetData();

                bool bRes = true;
                //shape ref for distribution description
                bRes &= ED_SetHardPointer(pobjData, eRBCR_ATT.ATT_SHAPE_DESCRIPTION_REF, ObjDescriptionData.ShapeId);
                //position
                bRes &= ED_SetPoints(pobjData, eRBCR_ATT.ATT_RNF_DESCRIPTION_INSERT_POINT, ObjPoints);
                
                //type
                bRes &= ED_SetType(pobjData, ObjStyle);
                //rest of atributes
                bRes &= ED_SetDescriptionData(pobjData, ObjDescriptionData);
                bRes &= ED_SetDescriptionLineOrientation(pobjData, ObjOrientation);
                // The object data is refreshed before switching to the entity data for the tablet.
                pobjComnEd.RefreshObject();
                //tablet
                pobjData = pobjComnEd.GetEntityData();
                // TextPlacementIndex gives 3 for Right, -1 for Left and 1 for any other side.
                bRes &= ED_SetDescriptionTabletPosition(pobjData, ObjDescriptionData.TextPlacementIndex, ObjDescriptionData.TabletAngle);
                bRes &= pobjComnEd.RefreshEntity();

                // The editor is closed before Finalize, whose result is added to the return value.
                pobjComnEd.Close();

                bRes &= Finalize();
                return bRes;
            }
            catch (Exception e)
            {
                if (pobjComnEd != null)
                    pobjComnEd.Close();
                throw new RbcrException(MethodBase.GetCurrentMethod(), e, RbcrError.Code);
            }
        }
        #endregion // Public Methods
    }

    /// <summary>
    /// Class describing distribution description points
    /// </summary>
    public class RbcrRnfDescriptionDistributionPoints : RbcrRnfDescriptionDistribution
    {
        #region Costructors
        /// <summary>
        /// May be null. The setter stores null as given, copies a non-empty array so that later
        /// changes to the caller's array have no effect, and ignores an empty array, keeping the
        /// previous value.
        /// </summary>
        protected int[] ObjActivePointsIdx;
        /// <summary>
        /// Empty construcotr
        /// </summary>
        public RbcrRnfDescriptionDistributionPoints() : base() { }
        /// <summary>
        /// constructor
        /// </summary>
        public RbcrRnfDescriptionDistributionPoints(int styleidx) : base(styleidx) { }
        #endregion // Constructors

        #region Properties
        /// <summary>
        /// Indexes of active points for distribution description
        /// </summary>
        public int[] ActivePointsIdx { get { return ObjActivePointsIdx; } set { if (value != null) { if (value.Length > 0) { ObjActivePointsIdx = new int[value.Length]; value.CopyTo(ObjActivePointsIdx, 0); } } else ObjActivePointsIdx = value; } }
        #endregion // Properties

        #region Public Methods
        /// <summary>
        /// Draws the object
        /// </summary>
        /// <returns>false in case of failure and sets RbcrError</returns>
        public override bool Draw()
        {
            // Declared outside the try so that the catch can close the shape editor after an
            // exception.
            IRbcrDotDbEditor pobjComnEd = null;
    
            try
            {
                eRBCR_OBJ type;
                // The shape object, not this description, is opened first, so its type is looked
                // up from ShapeId.
                if (!GetTypeFromObjId(ObjDescriptionData.ShapeId, out type))
                {
                    return false;
                }
                //Modification of shape
                if (!OpenInRbcrEd(out pobjComnEd, type, ObjDescriptionData.ShapeId, true))
                {
                    if (pobjComnEd != null)
                        pobjComnEd.Close(); // Need to close here only if open is failed
                    return false;
                }

                IRbcrDotData pobjData = pobjComnEd.GetData();

                bool bRes = true;

                //Distribution points
                int distPointsCount;
                // The point count is read from the shape's object data. The active flags are
                // written to its entity data, so the data is switched between the two calls.
                bRes &= ED_GetDistributionPointsCount(pobjData, out distPointsCount);
                pobjData = pobjComnEd.GetEntityData();
                bRes &= ED_SetDistributionPointsActive(pobjData, distPointsCount, ObjActivePointsIdx);
                bRes &= pobjComnEd.RefreshEntity();
                // Closed before ModifyShapeBar reopens the same shape.
                pobjComnEd.Close();

                //changing of non nurbs bar shape
                bRes &= ModifyShapeBar();

                // The description itself is created only here, after the shape has been changed.
                // The base Draw does not call ModifyShapeBar, so forced values are applied once.
                bRes &= base.Draw();
                return bRes;
            }
            catch (Exception e)
            {
                // Closes the shape editor if it is still open, then wraps the exception with the
                // current error code.
                if (pobjComnEd != null)
                    pobjComnEd.Close();
                throw new RbcrException(MethodBase.GetCurrentMethod(), e, RbcrError.Code);
            }
        }
        #endregion // Public Methods
    }
}
