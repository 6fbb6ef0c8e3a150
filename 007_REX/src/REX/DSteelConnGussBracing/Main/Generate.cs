/*
 * Defines an empty extension object; its only constructor forwards the extension to the base
 * class.
 */
namespace REX.DSteelConnGussBracing.Main
{
    using REX.Common;
    using REX.DSteelConnGuss;
    using REX.DSteelConnGussBracing;

    public class Generate : REX.Common.REXExtensionObject
    {
        public Generate(REX.Common.REXExtension Ext) : base(Ext)
        {
        }

    }
}
