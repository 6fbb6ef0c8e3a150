/*
 * Declares an extension object whose constructor only passes its extension to the
 * REXExtensionObject base.
 */
namespace REX.DSteelConnGussBracing.Main
{
    using REX.Common;
    using REX.DSteelConnGuss;

    public class DataColumn : REX.Common.REXExtensionObject
    {
        public DataColumn(REX.Common.REXExtension Ext) : base(Ext)
        {
        }
    }
}
