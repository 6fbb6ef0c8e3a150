/*
 * Maps integer element ids to string object handles wrapped in SolradexUniqueId and back, through
 * the utility service of the root object. On the id side 0 marks a missing element and on the
 * handle side null does.
 */
using REX.ModelSynch.Model;

using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Common;
using REX.ModelSynch;

namespace Identity.Mapping
{
    internal class UniqueIdMapper
    {
        private readonly IRbctDotRcad _rbctRcad;
        private readonly IRbctDotUtilService _rbctUtils;

        public UniqueIdMapper(IRbctDotRcad A_Solradex)
        {
            _rbctRcad = A_Solradex;
            _rbctUtils = _rbctRcad.GetSolradexUtilService();
        }

        public REX.ModelSynch.SolradexUniqueId GetUniqueIdForElement(int A_Id)
        {
            // Id 0 gives null without a lookup; a handle that wraps to a null id also gives null.
            if (A_Id == 0)
                return null;

            string stId2 = _rbctUtils.GetObjectHandle(A_Id);
            REX.ModelSynch.SolradexUniqueId unIdSolradex = new REX.ModelSynch.SolradexUniqueId(stId2);

            if (unIdSolradex.IsNull())
                return null;

            return unIdSolradex;
        }

        public int GetElementId(REX.ModelSynch.UniqueId A_UniqueId)
        {
            if (A_UniqueId == null)
                return 0;

            // Only SolradexUniqueId values are resolved; any other UniqueId kind gives 0.
            if (A_UniqueId is REX.ModelSynch.SolradexUniqueId)
                return GetElementIdFromHandle(((REX.ModelSynch.SolradexUniqueId)A_UniqueId));
            else
                return 0;
        }

        public int GetElementIdFromHandle(REX.ModelSynch.SolradexUniqueId A_UniqueId)
        {
            if (A_UniqueId == null)
                return 0;

            string stId1 = A_UniqueId.AsString();

            int inObjId = _rbctUtils.GetObjectIdFromHandle(stId1);
            return inObjId;
        }
    }
}
