/*
 * Extension object whose sole member forwards the extension to REXExtensionObject.
 */
namespace REX.DSteelConnColumnC.Main
{
    using REX.Common;

    public class Generate : REXExtensionObject
    {
        // Methods
        public Generate(REXExtension Ext) : base(Ext)
        {
        }
    }
}
