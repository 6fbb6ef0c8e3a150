/*
 * Declares an extension object that adds no members and only passes the given extension to its
 * REXExtensionObject base.
 */
namespace REX.DSteelConnGussBracing.Main
{
    using Autodesk.REX.Common;
    using REX.Common;
    using REX.Common.Robot.Tools;
    using REX.DSteelConnGuss;
    using REX.DSteelConnGussBracing;

    public class Structure : REX.Common.REXExtensionObject
    {
        public Structure(REX.Common.REXExtension Ext) : base(Ext)
        {
        }
    }
}
