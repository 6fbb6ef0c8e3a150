/*
 * Switches WinForms controls between enabled and disabled and greys their look to match. A combo
 * box keeps its selection in Tag while disabled and gets it back when enabled again.
 * SetControlsEnabled walks a whole control tree recursively.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace FormControls
{
    /// <summary>
    /// UIUtils implementation
    /// </summary>
    internal class ControlStateHelper
    {
        /// <summary>
        /// On disable, the current index is kept in Tag and the selection is cleared. On re-enable,
        /// it is restored: after disabling at index 3, enabling selects 3 again.
        /// </summary>
        public static void SetComboBoxEnabled(ComboBox comboBox, Boolean enabled, Boolean readOnly)
        {
            // Restores only when the box is currently disabled; a box left disabled because
            // readOnly was true goes through this restore again on the next enabling call.
            if ((enabled) && !(comboBox.Enabled))
            {
                comboBox.BackColor = System.Drawing.SystemColors.Window;
                if (comboBox.Tag != null)
                {
                    // The stored Tag is turned back into an index, so a Tag set elsewhere must
                    // also hold a valid index.
                    comboBox.SelectedIndex = Convert.ToInt16(comboBox.Tag);
                }
                else
                {
                    // With no stored index, the first item is chosen, and an empty box is left
                    // with no selection.
                    if (comboBox.Items.Count > 0)
                        comboBox.SelectedIndex = 0;
                }
            }

            if (!enabled)
            {
                // An index of -1 is never stored, so a box disabled twice keeps its first saved
                // selection.
                if (comboBox.SelectedIndex != -1)
                    comboBox.Tag = comboBox.SelectedIndex;
                comboBox.BackColor = System.Drawing.SystemColors.Control;
                comboBox.SelectedIndex = -1;

            }
            comboBox.Enabled = enabled && !readOnly;
        }
        /// <summary>
        /// Only the listed control types change, but it still recurses into every control that has
        /// children.
        /// </summary>
        public static void SetControlsEnabled(Control.ControlCollection controls, Boolean enabled)
        {
            foreach (Control ctrl in controls)
            {
                if (ctrl is Autodesk.REX.Controls.REXEditBox) { ((Autodesk.REX.Controls.REXEditBox)ctrl).Enabled = enabled; }
                if (ctrl is Label) { ((Label)ctrl).ForeColor = enabled ? SystemColors.ControlText : SystemColors.ControlDark; }
                if (ctrl is ImageComboControls.ImageComboBox) { ((ImageComboControls.ImageComboBox)ctrl).Enabled = enabled; }
                if (ctrl is CheckBox) { ((CheckBox)ctrl).Enabled = enabled; ((CheckBox)ctrl).ForeColor = enabled ? SystemColors.ControlText : SystemColors.ControlDark; }
                if (ctrl is GroupBox) { ((GroupBox)ctrl).Enabled = enabled; }

                if (ctrl.Controls.Count > 0)
                    SetControlsEnabled(ctrl.Controls, enabled);
            }
        }
    }
}
