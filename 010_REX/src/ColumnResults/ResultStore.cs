using REX.Common;

namespace ColumnReinforcementResults
{
    /// <summary>
    /// The results object the column extension hands to the framework (GetResults). The column
    /// results themselves (bars, tables) are kept in the extension data, so this adds nothing to
    /// REXResults.
    /// </summary>
    internal class ResultStore : REXResults
    {
        public ResultStore(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
