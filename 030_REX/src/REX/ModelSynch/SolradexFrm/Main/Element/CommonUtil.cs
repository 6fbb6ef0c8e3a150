using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Formwork.Enums;
using Autodesk.SOLRADEX.Root;
using Identity.Mapping;
using MaterialManagement;
using REX.ContentGenerator.Families;

namespace REX.ModelSynch.SolradexFrm.Main.Element
{
    /// <summary>
    /// Edits shared by every kind of formwork element (beam, column, wall, slab): the material, the
    /// section and the erasing of the element that a reference-model id maps to. The material and
    /// the section are the element's material and profile objects, whatever its kind.
    /// </summary>
    internal static class CommonUtil
    {
        /// <summary>
        /// Sets the material of the element mapped to the id, adding the material to the drawing
        /// when it has none like it. False, with the reason in the error status, when the element
        /// is not found or the value is not written.
        /// </summary>
        public static bool SetMaterialId(SolradexErrorStatus A_ES, UniqueIdMapper A_IdU, MaterialManager A_MU,
            IRbcxDotIDataEditor A_Editor, UniqueId A_UnId, REXFamilyType_Material A_Material)
        {
            int materialId = A_MU.ResolveMaterialId(A_Material);
            if (materialId == 0)
            {
                A_ES.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
                return false;
            }
            return SetObjectId(A_ES, A_IdU, A_Editor, A_UnId, eRBCX_ATT.IdSsV2DataMaterialObject, materialId);
        }

        /// <summary>
        /// Sets the profile section of the element mapped to the id. A section number of 0 (no
        /// section) is not written.
        /// </summary>
        public static bool SetSectionId(SolradexErrorStatus A_ES, UniqueIdMapper A_IdU,
            IRbcxDotIDataEditor A_Editor, UniqueId A_UnId, int A_SectionId)
        {
            if (A_SectionId == 0)
            {
                A_ES.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
                return false;
            }
            return SetObjectId(A_ES, A_IdU, A_Editor, A_UnId, eRBCX_ATT.IdSsV2DataMaterialProfileObject, A_SectionId);
        }

        /// <summary>
        /// Erases the element of the given kind mapped to the id. Returns the erased element's id,
        /// or 0 when no element of that kind is mapped to the id or the erase fails.
        /// </summary>
        public static int EraseFormworkElement(UniqueId A_UnId, IRbctDotRcad A_Solradex, UniqueIdMapper A_IdU,
            IRbcxDotDbEditService A_DbEdit, eRBCX_OBJ A_Type)
        {
            int elementId = A_IdU.GetElementId(A_UnId);
            if (elementId == 0)
                return 0;

            // An id that maps to an element of another kind is left alone.
            if (A_Solradex.GetFormworkService().GetFormworkElementService().GetFormworkElementObjectType(elementId) != A_Type)
                return 0;

            IRbcxDotIDataEditor editor = A_DbEdit.CreateIDataEditor(A_Type, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
            editor.SetId(elementId);
            if (!editor.Open(true))
                return 0;
            bool erased = editor.Erase();
            editor.Close();
            return erased ? elementId : 0;
        }

        private static bool SetObjectId(SolradexErrorStatus A_ES, UniqueIdMapper A_IdU, IRbcxDotIDataEditor A_Editor,
            UniqueId A_UnId, eRBCX_ATT A_Attribute, int A_Value)
        {
            int elementId = A_IdU.GetElementId(A_UnId);
            if (elementId == 0)
            {
                A_ES.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
                return false;
            }

            A_Editor.SetId(elementId);
            if (!A_Editor.Open(true))
            {
                A_ES.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
                return false;
            }

            bool written = false;
            IRbcxDotData data = A_Editor.GetData();
            if (data != null)
                written = data.SetObjectIdValue(A_Attribute, eRBCX_PAR.Id, A_Value);
            A_Editor.Close();

            if (!written)
                A_ES.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);
            return written;
        }
    }
}
