using REX.Common;

namespace REX.DReinfBeam.Resources.Dialogs
{
    /// <summary>
    /// The main control of the beam reinforcement module: the engine's shared frame (REXModuleMainControl)
    /// with this module's pages.
    /// </summary>
    public class MainControl : REXModuleMainControl
    {
        /// <summary>Pages of the extension (L1 to L10, image indexes 0 to 9); their image index is their position.</summary>
        private const int PageCount = 10;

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
