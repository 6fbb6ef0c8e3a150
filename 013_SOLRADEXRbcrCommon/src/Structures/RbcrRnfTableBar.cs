using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfTableBar : RbcrRnfTable
    {
        protected Int32 ObjStartPosition;
        protected Int32 ObjEndPosition;
        private Boolean _fullrefresh;
        #region Create
        /// <summary>
        /// Initializes a new instance of the <see cref="RbcrRnfTableBar"/> class ask for a new view
        /// </summary>
        /// <param name="pt">the insert point for the table</param>
        public RbcrRnfTableBar(RbcrPoint pt)
            : base(pt)
        {
            if (!InitializeProperties(0, 0, true)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="RbcrRnfTableBar"/> class ask for a new view
        /// </summary>
        /// <param name="pt">the insert point for the table</param>
        /// <param name="start">The starting position</param>
        /// <param name="end">The ending position</param>
        public RbcrRnfTableBar(RbcrPoint pt, Int32 start, Int32 end)
            : base(pt)
        {
            if (!InitializeProperties(start, end, false)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        static RbcrRnfTableBar() { }
        private Boolean InitializeProperties(Int32 start, Int32 end, Boolean refreshall)
        {
            try
            {
                ObjStartPosition = start;
                ObjEndPosition = end;
                _fullrefresh = refreshall;
                ObjRnfType = eRBCR_OBJ.eRBCR_OBJ_RBCR_TABLE_BAR;
                return true;
            }
            catch { return false; }
        }
        #endregion

        #region Draw
        protected override Boolean DrawSetTableData(IRbcrDotData data)
        {
            try
            {
                if (null == data) { RbcrError.Code = ERbcrErrorCode.ParameterNull; return false; }
                // With auto refresh, or when no range was given, all positions are listed and the
                // start and end are ignored.
                if (_fullrefresh || RefreshExisting) { return ED_SetTableRangeAll(data); }
                return ED_SetTableRange(data, ObjStartPosition, ObjEndPosition);
            }
            catch { return false; }
        }
        #endregion
    }
}
