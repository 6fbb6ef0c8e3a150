/*
 * Plain WinForms RadioButton subclass that adds no members of its own.
 */
using System.Windows.Forms;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BRadioButton : RadioButton
    {
    }
}
