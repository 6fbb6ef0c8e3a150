/*
 * Draws a bar-trace description. It creates a new object in the editor and writes the shape
 * reference, insert point, trace flag, lap-bar segment and Data attributes. It then writes the
 * tablet position to the entity data. After closing that editor it calls ModifyShapeBar, which
 * writes forced values into the referenced shape, and then Finalize. A failed step makes Draw
 * return false; an exception closes the editor and is rethrown as RbcrException.
 */
using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Class describing bar description
    /// </summary>
    public class RbcrRnfDescriptionBar : RbcrRnfDescription
    {
        #region Constructors
        /// <summary>
        /// Empty construcotr
        /// </summary>
        public RbcrRnfDescriptionBar()
            : base()
        {
            // This runs after the base constructor has already created the points, data and
            // shape-data objects.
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
                // Marks this description as a bar trace.
                ObjRnfType = eRBCR_OBJ.OBJ_BAR_TRACE;
                return true;
            }
            catch
            {
                return false;
            }
        }
        #endregion // Constructors

        #region Public Methods
        /// <summary>
        /// Draws the object
        /// </summary>
        /// <returns>false in case of failure and sets RbcrError</returns>
        public override bool Draw()
        {
            IRbcrDotDbEditor pobjComnEd = null;

            try
            {
                //Creation of bar description
                if (!CreateNewInRbcrEd(out pobjComnEd, out ObjId))
                {
                    return false;
                }
                // Attributes go to the object data here. The tablet position later goes to the
                // entity data, and each part is followed by its own refresh.
                IRbcrDotData pobjData = pobjComnEd.GetData();

                bool bRes = true;
                //shape ref for bar description
                bRes &= ED_SetHardPointer(pobjData, eRBCR_ATT.ATT_SHAPE_DESCRIPTION_REF, ObjDescriptionData.ShapeId);
                //position
                bRes &= ED_SetPoints(pobjData, eRBCR_ATT.ATT_BAR_TRACE_INSERT_POINT, ObjPoints);

                //set trace data
                bRes &= ED_SetDescriptionBarTrace(pobjData, ObjDescriptionDataShape.BarTrace);
                //Lap bar segment
                bRes &= ED_SetDescriptionLapBar(pobjData, ObjDescriptionData.LapBarSegment);
                //rest of atributes
                bRes &= ED_SetDescriptionData(pobjData, ObjDescriptionData);
                pobjComnEd.RefreshObject();
                //tablet
                pobjData = pobjComnEd.GetEntityData();
                // TextPlacementIndex maps Right to 3, Left to -1 and any other side to 1. With the
                // default Right placement, 3 is sent.
                bRes &= ED_SetDescriptionTabletPosition(pobjData, ObjDescriptionData.TextPlacementIndex, ObjDescriptionData.TabletAngle);
                bRes &= pobjComnEd.RefreshEntity();

                // The description editor is closed before ModifyShapeBar opens the shape object in
                // an editor of its own.
                pobjComnEd.Close();

                //changing of non nurbs bar shape
                bRes &= ModifyShapeBar();

                // Finalize runs even if earlier steps failed, and its result is folded into the
                // return value.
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
}
