using REX.Common;

namespace REX.DReinfColumn.Resources.Dialogs
{
    /// <summary>
    /// The main control of the column reinforcement module: the engine's shared frame (REXModuleMainControl)
    /// with this module's pages.
    /// </summary>
    public class MainControl : REXModuleMainControl
    {
        /// <summary>Pages of the extension (L1 to L6, image indexes 0 to 5); their image index is their position.</summary>
        private const int PageCount = 6;

        public MainControl()
            : base(PageCount)
        {
            SetImageList();
        }

        public MainControl(REXExtension Ext)
            : base(Ext, PageCount)
        {
            SetImageList();
        }
    }
}
