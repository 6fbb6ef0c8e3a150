/*
 * Adds nothing to REXExtensionObject; the constructor only passes the extension on.
 */
namespace REX.DSteelConnColumnC.Main
{
    using REX.Common;

    public class DataColumn : REXExtensionObject
    {
        // Methods
        public DataColumn(REXExtension Ext) : base(Ext)
        {
        }
    }
}
