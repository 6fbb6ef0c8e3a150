using System.Windows.Forms;
using REX.Common;

namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    /// <summary>
    /// Gives a page or sub-panel the look of the module's main control before its boxes are
    /// registered: the same font, scaled from it, so panels built on their own match the pages
    /// the engine shows.
    /// </summary>
    internal sealed class DialogLayoutHelper
    {
        private static readonly DialogLayoutHelper instance = new DialogLayoutHelper();

        private DialogLayoutHelper()
        {
        }

        public static DialogLayoutHelper Instance
        {
            get { return instance; }
        }

        public void ApplyLayout(REXExtension extension, Control control)
        {
            if (extension == null || control == null)
            {
                return;
            }
            Control mainControl = extension.GetControl();
            if (mainControl == null || object.ReferenceEquals(mainControl, control))
            {
                return;
            }
            control.Font = mainControl.Font;
        }
    }
}
