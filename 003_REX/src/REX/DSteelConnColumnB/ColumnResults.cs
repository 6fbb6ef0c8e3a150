using REX.Common;

namespace REX.DSteelConnColumnB
{
    /// <summary>
    /// Results of the column base extension. The connection is checked in the host, so no result
    /// values are kept here.
    /// </summary>
    internal class ColumnResults : REXResults
    {
        public ColumnResults(REXExtension Ext) : base(Ext)
        {
        }
    }
}
