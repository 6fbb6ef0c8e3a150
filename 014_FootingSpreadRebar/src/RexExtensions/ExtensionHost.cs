using REX.Common;
using RobotFootingExport;


namespace RexExtensions
{
    /// <summary>
    /// Adds nothing to FootingSpreadExtension2 except implementing IExtensionModule.
    /// </summary>
    class ExtensionHost : FootingSpreadExtension2, IExtensionModule
    {
        /// <summary>
        /// Passes the module application straight to the base.
        /// </summary>
        public ExtensionHost(REX.Common.REXApplication App)
            : base(App)
        {
        }
    }
}
