/*
 * An extension object with nothing but a constructor that hands the given extension to
 * REXExtensionObject.
 */
namespace REX.DSteelConnGussBracing.Main
{
    using Autodesk.REX.Common;
    using REX.Common;
    using REX.DSteelConnGuss;
    using REX.DSteelConnGussBracing;

    public class Presentation : REX.Common.REXExtensionObject
    {
        public Presentation(REX.Common.REXExtension Ext) : base(Ext)
        {
        }
    }
}
