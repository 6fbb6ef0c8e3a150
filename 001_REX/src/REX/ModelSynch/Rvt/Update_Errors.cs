/*
 * Result codes for an update operation, mirroring the create codes.
 */
namespace REX.ModelSynch.Rvt
{
    public enum Update_Errors
    {
        eOK,
        eNOT_UPDATED,
        eNOT_UPDATED_SECTION
    }
}
