using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// A beam schedule. Its element ids are handled by the element table base, and this class only
    /// sets the object type.
    /// </summary>
    public class RbcrRnfTableBeam : RbcrRnfTableElement
    {
        #region Create
        /// <summary>
        /// Initializes a new instance of the <see cref="RbcrRnfTableBeam"/> class ask for a new view
        /// </summary>
        /// <param name="pt">the insert point for the table</param>
        /// <param name="ids">the ids of the elements in the table</param>
        public RbcrRnfTableBeam(RbcrPoint pt, Int32[] ids)
            : base(pt, ids)
        {
            if (!InitializeProperties()) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        static RbcrRnfTableBeam() { }
        private Boolean InitializeProperties()
        {
            try
            {
                ObjRnfType = eRBCR_OBJ.eRBCR_OBJ_RBCR_TABLE_BEAM;
                return true;
            }
            catch { return false; }
        }
        #endregion
    }
}
