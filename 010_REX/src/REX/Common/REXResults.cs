/*
 * Extension data block whose data type is set to Results.
 */
namespace REX.Common
{
    public class REXResults : REXExtensionData
    {
        public REXResults(REXExtension Ext) : base(Ext)
        {
            DataTypeVal = DataType.Results;
        }
    }
}
