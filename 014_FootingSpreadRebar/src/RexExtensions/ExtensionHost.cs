using REX.Common;
using RobotFootingExport;


namespace RexExtensions
{
    /// <summary>
    /// Adds nothing to FootingSpreadExtension2 except implementing af.IExtensionModule.
    /// </summary>
    class ExtensionHost : FootingSpreadExtension2, af.IExtensionModule
    {
        /// <summary>
        /// Passes the host's extension object straight to the base.
        /// </summary>
        public ExtensionHost(REX.Common.REXExtension Extension)
            : base(Extension)
        {
        }
    }
}
