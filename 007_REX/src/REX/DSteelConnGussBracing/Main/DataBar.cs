/*
 * Holds no members of its own; only forwards the extension to REXExtensionObject.
 */
namespace REX.DSteelConnGussBracing.Main
{
    using REX.Common;
    using REX.DSteelConnGuss;

    public class DataBar : REX.Common.REXExtensionObject
    {
        public DataBar(REX.Common.REXExtension Ext) : base(Ext)
        {
        }
    }
}
