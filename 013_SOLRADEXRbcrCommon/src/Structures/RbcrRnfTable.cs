/*
 * Abstract base for tables placed at an insert point. RefreshExisting starts from the
 * isTableAutoUpdate display preference. When it is set, Draw looks for an existing global table of
 * the same object type and refreshes that table instead of creating a new one. Otherwise Draw
 * creates a new object, writes the insert point and the subclass data through DrawSetTableData,
 * refreshes, closes the editor and calls Finalize. CanRefresh finds candidates by collecting all
 * entities into a temporary selection set.
 */
using System;
using System.Linq;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public abstract class RbcrRnfTable : RbcrRnfEntity
    {
        protected RbcrPoint ObjInsertPoint;
        protected Boolean ObjRefreshExisting;

        /// <summary>
        /// A null point sets ParameterNull and the constructor throws RbcrException.
        /// </summary>
        public RbcrRnfTable(RbcrPoint pt)
        {
            if (!InitializeProperties(pt)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        private Boolean InitializeProperties(RbcrPoint pt)
        {
            // This is set from the preference before the point is checked.
            RefreshExisting = RbcrPref.Display.isTableAutoUpdate;
            if (null == pt)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                ObjInsertPoint = new RbcrPoint(pt);
                return true;
            }
            catch { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }
        static RbcrRnfTable() { }
        public Boolean RefreshExisting
        {
            get { return ObjRefreshExisting; }
            set { ObjRefreshExisting = value; }
        }
        /// <summary>
        /// **Note** This function calls RbcrSys.Select.All which 
        /// manipulates Acad.SelectionSet
        /// </summary>
        /// <param name="idtorefresh">the id of the existing global table of the same type</param>
        /// <returns>true if such a table was found. Otherwise, false</returns>
        protected Boolean CanRefresh(out Int32 idtorefresh)
        {
            // Scans the entities one by one and returns the first whose name starts with RBCR
            // (case ignored), whose object type equals ObjRnfType and which reads as global.
            // Entities whose data cannot be read are skipped, and the temporary selection set is
            // deleted after the loop.
            idtorefresh = 0;
            try
            {
                IRbctDotAcadSelectionSet selset;
                if (!RbcrSys.Select.Create(out selset, "tmpSelSet")) { return false; }
                if (!RbcrSys.Select.All(selset)) { return false; }
                for (int i = 0; i < selset.Count; i++)
                {
                    IRbctDotAcadEntity item = selset.Item(i);
                    if (!item.ObjectName.StartsWith("RBCR", StringComparison.OrdinalIgnoreCase)) { continue; }
                    if (RbcrSys.RbcrService.ObjectType(item.ObjectID) != ObjRnfType) { continue; }
                    IRbcrDotDbEditor ed;
                    // Editors opened here are closed before the loop moves on.
                    if (!OpenInRbcrEd(out ed, ObjRnfType, item.ObjectID, false)) { continue; }
                    IRbcrDotData data = ed.GetData();
                    Boolean isglobal;
                    Boolean read = ED_GetTableIsGlobal(data, out isglobal);
                    ed.Close();
                    if (!read) { continue; }
                    if (isglobal) { idtorefresh = item.ObjectID; break; }
                }
                selset.Delete();
                return idtorefresh != 0;
            }
            catch { return false; }
        }

        public override Boolean Draw()
        {
            IRbcrDotDbEditor ed = null;
            try
            {
                // CanRefresh writes the found id straight into ObjId, and RefreshObject then
                // updates that table; with no match, a new one is created.
                if (RefreshExisting && CanRefresh(out ObjId)) { return RefreshObject(); }
                if (!CreateNewInRbcrEd(out ed, out ObjId)) { return false; }
                IRbcrDotData data = ed.GetData();
                Boolean ret = ED_SetTableInsertPoint(data, ObjInsertPoint);
                ret &= DrawSetTableData(data);
                ret &= ed.RefreshObject();
                ret &= ed.RefreshEntity();
                ed.Close();
                ret &= Finalize();
                return ret;
            }
            catch (Exception e) { if (null != ed) { ed.Close(); } throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), e, RbcrError.Code); }
        }
        /// <summary>
        /// The base version only checks for null data; derived tables override it to write their
        /// own content.
        /// </summary>
        protected virtual Boolean DrawSetTableData(IRbcrDotData data)
        {
            if (null == data) { RbcrError.Code = ERbcrErrorCode.ParameterNull; return false; }
            return true;
        }
    }
}
