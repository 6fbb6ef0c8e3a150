/*
 * Extension object that adds nothing beyond its base constructor.
 */
using REX;
using REX.Common;
namespace REX.DSteelConnB2CEP.Main
{
    public class DataColumn : REXExtensionObject
    {
        public DataColumn(REXExtension Ext) : base(Ext)
        {
        }
    }
}
