using REX.Common;

namespace REX.DSteelConnB2CEP.Resources.Dialogs
{
    /// <summary>
    /// The main control of the end-plate joint module: the engine's shared frame (REXModuleMainControl)
    /// with this module's pages.
    /// </summary>
    public class MainControl : REXModuleMainControl
    {
        /// <summary>Pages of the extension in layout order; their image index is their position.</summary>
        private const int PageCount = 7;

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
