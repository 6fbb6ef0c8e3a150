// Stands in for the layout helper the shared Robot widgets (UserControlRobotElem, UserCtrlProfile,
// UserControlRobotElemWithLabels) call when a section is bound to them; the project has no source
// for it. It does the job of the modules' own page helpers: the widget takes the look of the
// extension's main control.
using System.Windows.Forms;

namespace REX.Common.Robot.Components
{
    /// <summary>
    /// Gives a Robot widget the font of its extension's main control, so a widget built on its own
    /// matches the pages the engine shows.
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

        public void InitByExtension(REXExtension extension, Control control)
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
