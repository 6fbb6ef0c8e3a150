/*
 * Result codes for a create operation, from success to the two not-created cases.
 */
namespace REX.ModelSynch.Rvt
{
    #region Create
    public enum Create_Errors
    {
        eOK,
        eNOT_CREATED,
        eNOT_CREATED_SECTION
    }
    #endregion
}
