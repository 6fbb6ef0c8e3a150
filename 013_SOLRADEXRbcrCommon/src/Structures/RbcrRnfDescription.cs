/*
 * Base for reinforcement descriptions. It owns a point array, a data record and a shape-data
 * record, and creates all three in its constructor. Properties expose them, and their setters
 * reject null by setting RbcrError.Code instead of throwing. Subclasses draw the description
 * object and can call ModifyShapeBar, which reopens the shape referenced by Data.ShapeId and
 * writes into it the count, spacing and length that Data marks as forced. ModifyShapeBar reads
 * ShapeId and the force flags when it is called, so they must be set before drawing.
 */
using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Main;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Base class for all reinforcement descriptions
    /// </summary>
    public abstract class RbcrRnfDescription : RbcrRnfEntity
    {
        #region Constructors
        /// <summary>
        /// All three are created in the constructor, and the property setters replace them only
        /// with non-null values; a null assignment keeps the old object.
        /// </summary>
        protected RbcrRnfDescriptionData ObjDescriptionData;
        protected RbcrRnfDescriptionDataShape ObjDescriptionDataShape;
        protected RbcrPointArray ObjPoints;
        /// <summary>
        /// Empty constructor
        /// </summary>
        public RbcrRnfDescription()
        {
            // If any of the three allocations fails, the constructor throws an RbcrException with
            // the current RbcrError.Code, so no instance is left with unset fields.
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
                ObjDescriptionData = new RbcrRnfDescriptionData();
                ObjDescriptionDataShape = new RbcrRnfDescriptionDataShape();
                ObjPoints = new RbcrPointArray();
                
                return true;
            }
            catch
            {
                return false;
            }
        }
        #endregion // Constructors

        #region Properties
        /// <summary>
        /// Points describing position of the description;  1 point - 3D/2D  2 points - 2D
        /// </summary>
        public RbcrPointArray Points { get { return ObjPoints; } set { if (value == null) RbcrError.Code = ERbcrErrorCode.ParameterNull; else ObjPoints = new RbcrPointArray(value); } }

        /// <summary>
        /// Object during Draw that containt data for btd sheet
        /// </summary>
        public RbcrRnfDescriptionData Data { get { return ObjDescriptionData; } set { if (value == null) RbcrError.Code = ERbcrErrorCode.ParameterNull; else ObjDescriptionData = value; } }

        /// <summary>
        /// Object during Draw that contail data for set of bar
        /// </summary>
        public RbcrRnfDescriptionDataShape DataShape { get { return ObjDescriptionDataShape; } set { if (value == null) RbcrError.Code = ERbcrErrorCode.ParameterNull; else ObjDescriptionDataShape = value; } }
        #endregion // Properties

        #region Protected Methods
        /// <summary>
        /// Create Forced values
        /// </summary>
        /// <returns></returns>
        protected bool ModifyShapeBar()
        {
            // Declared outside the try so that the catch can close an editor opened before an
            // exception.
            IRbcrDotDbEditor pobjComnEd = null;
            try
            {
                eRBCR_OBJ type;
                // The shape's object type is looked up from its id and then passed to
                // OpenInRbcrEd. An id whose type cannot be found ends the method with false before
                // anything is opened.
                if (!GetTypeFromObjId(ObjDescriptionData.ShapeId, out type))
                {
                    return false;
                }
                //Modification of shape 
                if (!OpenInRbcrEd(out pobjComnEd, type, ObjDescriptionData.ShapeId, true))
                {
                    return false;
                }
                IRbcrDotData pobjData = pobjComnEd.GetData();
                // Each step is combined with &=, which does not short-circuit. Every forced value
                // is still written after an earlier one fails, and the method returns false if any
                // step failed.
                bool bRes = true;

                //Forced number of elements
                if (ObjDescriptionData.ForceNumber)
                {
                    // The count is passed with LapBarSegment minus one. A segment of 0 becomes -1,
                    // and a segment of 2 becomes 1.
                    bRes &= ED_SetBarCountForced(pobjData, ObjDescriptionData.Number, ObjDescriptionData.LapBarSegment - 1);
                }
                //Forced spacing
                if (ObjDescriptionData.ForceSpacing)
                {
                    bRes &= ED_SetBarSpacingForced(pobjData, ObjDescriptionData.Spacing);
                }
                //Forced length
                if (ObjDescriptionData.ForceLength)
                {
                    bRes &= ED_SetBarLengthForced(pobjData, ObjDescriptionData.Length);
                }
				
                // The shape's data is refreshed, and the editor is closed whether or not the
                // forced writes succeeded.
                bRes &= pobjComnEd.RefreshObject();
                pobjComnEd.Close();
                return bRes;
            }
            catch
            {
                // On exception the editor is closed if it was opened, and the exception is
                // swallowed, so callers only see false.
                if (pobjComnEd != null)
                    pobjComnEd.Close();
                return false;
            }
        }
        #endregion // Protected Methods
    }
}
