using REX;
using REX.Common;
using REX.DSteelConnBeamData;
using System;
using System.Drawing;
using System.Windows.Forms;
using ImageComboControls;
namespace SteelConnectionHelpers
{
	internal class ControlStateHelper
	{
		/// <summary>
		/// Enables or greys out a combo box while remembering its selection. With enable false the
		/// current index is stashed in Tag and the box is cleared; when it is re-enabled, the
		/// stashed index is restored, or the first item is picked if nothing was stored.
		/// keepDisabled keeps the box disabled even when enable is true.
		/// </summary>
		public static void SetComboBoxState(ComboBox comboBox, bool enable, bool keepDisabled)
		{
			if (enable && !comboBox.Enabled)
			{
				comboBox.BackColor = SystemColors.Window;
				if (comboBox.Tag != null)
				{
					comboBox.SelectedIndex = Convert.ToInt16(comboBox.Tag);
				}
				else if (comboBox.Items.Count > 0)
				{
					comboBox.SelectedIndex = 0;
				}
			}
			if (!enable)
			{
				// An index of -1 is not stored, so clearing an already empty box keeps the earlier
				// remembered index.
				if (comboBox.SelectedIndex != -1)
				{
					comboBox.Tag = comboBox.SelectedIndex;
				}
				comboBox.BackColor = SystemColors.Control;
				comboBox.SelectedIndex = -1;
			}
			comboBox.Enabled = (enable && !keepDisabled);
		}

		public static void SetControlsEnabled(Control.ControlCollection controls, bool enable)
		{
			foreach (Control item in controls)
			{
				Autodesk.REX.Controls.REXEditBox rEXEditBox = item as Autodesk.REX.Controls.REXEditBox;
				if (rEXEditBox != null)
				{
					rEXEditBox.Enabled = enable;
				}
				Label label = item as Label;
				if (label != null)
				{
					label.ForeColor = ((!enable) ? SystemColors.ControlDark : SystemColors.ControlText);
				}
				ImageComboBox imageComboBox = item as ImageComboBox;
				if (imageComboBox != null)
				{
					imageComboBox.Enabled = enable;
				}
				CheckBox checkBox = item as CheckBox;
				if (checkBox != null)
				{
					checkBox.Enabled = enable;
					checkBox.ForeColor = ((!enable) ? SystemColors.ControlDark : SystemColors.ControlText);
				}
				GroupBox groupBox = item as GroupBox;
				if (groupBox != null)
				{
					groupBox.Enabled = enable;
				}
				// Recurses into every container, so nested controls are covered at any depth.
				if (item.Controls.Count > 0)
				{
					SetControlsEnabled(item.Controls, enable);
				}
			}
		}
	}
}
