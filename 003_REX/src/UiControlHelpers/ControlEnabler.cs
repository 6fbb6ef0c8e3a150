/*
 * Switches WinForms controls between enabled and greyed states. A combo box's selected index is
 * stored in its Tag while it is disabled and restored when it is enabled again. The second helper
 * walks nested control collections recursively.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace UiControlHelpers
{
    class ControlEnabler
    {
        public static void SetComboBoxState(ComboBox comboBox1, bool enable, bool forceDisable)
        {
            // Restoring runs only on a disabled-to-enabled change. It uses the index saved in Tag,
            // otherwise the first item; an empty list keeps the current index.
            if (enable && (!comboBox1.Enabled))
            {
                comboBox1.BackColor = System.Drawing.SystemColors.Window;
                if (comboBox1.Tag != null)
                {
                    comboBox1.SelectedIndex = Convert.ToInt16(comboBox1.Tag);
                }
                else if (comboBox1.Items.Count > 0)
                {
                    comboBox1.SelectedIndex = 0;
                }
            }
            if (enable == false)
            {
                // The index is saved only when one is selected, so repeated disables keep the
                // earlier saved value.
                if (comboBox1.SelectedIndex != -1)
                {
                    comboBox1.Tag = comboBox1.SelectedIndex;
                }
                comboBox1.BackColor = System.Drawing.SystemColors.Control;
                comboBox1.SelectedIndex = -1;
            }
            // With forceDisable the control stays disabled even though enable restored its colour
            // and selection above.
            comboBox1.Enabled = enable && (!forceDisable);
        }

        public static void SetControlsEnabled(Control.ControlCollection controls, bool enabled)
        {
            // Labels and check boxes also get grey text when disabled. Every control with children
            // is recursed into, whatever its type.
            foreach (Control control in controls)
            {
                Autodesk.REX.Controls.REXEditBox rexedit = control as Autodesk.REX.Controls.REXEditBox;
                if (rexedit != null)
                {
                    rexedit.Enabled = enabled;
                }

                Label l = control as Label;
                if (l != null)
                {
                    l.ForeColor = enabled ? System.Drawing.SystemColors.ControlText : System.Drawing.SystemColors.ControlDark;
                }

                ImageComboControls.ImageComboBox usr = control as ImageComboControls.ImageComboBox;
                if (usr != null)
                {
                    usr.Enabled = enabled;
                }

                CheckBox cb = control as CheckBox;
                if (cb != null)
                {
                    cb.Enabled = enabled;
                    cb.ForeColor = enabled ? System.Drawing.SystemColors.ControlText : System.Drawing.SystemColors.ControlDark;
                }

                GroupBox gr = control as GroupBox;
                if (gr != null)
                {
                    gr.Enabled = enabled;
                }

                if (control.Controls.Count > 0)
                {
                    SetControlsEnabled(control.Controls, enabled);
                }
            }
        }
    }
}
