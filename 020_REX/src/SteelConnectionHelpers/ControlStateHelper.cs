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
		/// Enables or greys out a combo box while remembering its selection. With e false the
		/// current index is stashed in Tag and the box is cleared; when it is re-enabled, the
		/// stashed index is restored, or the first item is picked if nothing was stored. h keeps
		/// the box disabled even when e is true.
		/// </summary>
		public static void SetComboBoxState(ComboBox b, bool e, bool h)
		{
			if (e && !b.Enabled)
			{
				b.BackColor = SystemColors.Window;
				if (b.Tag != null)
				{
					b.SelectedIndex = Convert.ToInt16(b.Tag);
				}
				else if (b.Items.Count > 0)
				{
					b.SelectedIndex = 0;
				}
			}
			if (!e)
			{
				// An index of -1 is not stored, so clearing an already empty box keeps the earlier
				// remembered index.
				if (b.SelectedIndex != -1)
				{
					b.Tag = b.SelectedIndex;
				}
				b.BackColor = SystemColors.Control;
				b.SelectedIndex = -1;
			}
			b.Enabled = (e && !h);
		}

		public static void SetControlsEnabled(Control.ControlCollection b, bool e)
		{
			foreach (Control item in b)
			{
				Autodesk.REX.Controls.REXEditBox rEXEditBox = item as Autodesk.REX.Controls.REXEditBox;
				if (rEXEditBox != null)
				{
					rEXEditBox.Enabled = e;
				}
				Label label = item as Label;
				if (label != null)
				{
					label.ForeColor = ((!e) ? SystemColors.ControlDark : SystemColors.ControlText);
				}
				ImageComboBox imageComboBox = item as ImageComboBox;
				if (imageComboBox != null)
				{
					imageComboBox.Enabled = e;
				}
				CheckBox checkBox = item as CheckBox;
				if (checkBox != null)
				{
					checkBox.Enabled = e;
					checkBox.ForeColor = ((!e) ? SystemColors.ControlDark : SystemColors.ControlText);
				}
				GroupBox groupBox = item as GroupBox;
				if (groupBox != null)
				{
					groupBox.Enabled = e;
				}
				// Recurses into every container, so nested controls are covered at any depth.
				if (item.Controls.Count > 0)
				{
					SetControlsEnabled(item.Controls, e);
				}
			}
		}
	}
}
