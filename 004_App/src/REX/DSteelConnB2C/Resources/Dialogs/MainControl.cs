using REX.Common;

namespace REX.DSteelConnB2C.Resources.Dialogs
{
    /// <summary>
    /// The main control of the beam-to-column shear connection module: the engine's shared frame (REXModuleMainControl)
    /// with this module's pages.
    /// </summary>
    internal class MainControl : REXModuleMainControl
    {
        /// <summary>Pages of the extension in layout order; their image index is their position.</summary>
        private const int PageCount = 12;

        public MainControl()
            : base(PageCount)
        {
        }

        public MainControl(REXExtension Ext)
            : base(Ext, PageCount)
        {
        }
    }
}
