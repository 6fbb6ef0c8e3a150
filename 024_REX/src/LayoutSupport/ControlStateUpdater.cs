/*
 * Localises and toggles WinForms controls in a form or user control. SetControlTextsRecursive
 * replaces the text of every control whose Tag starts with "UNIT_" with that unit's display name
 * from the extension's Units. SetControlsEnabled and SetControlsVisible walk the whole control
 * tree and change only numeric boxes, edit boxes, labels and combo boxes, leaving containers
 * themselves unchanged.
 */
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXEditbox;
using REX.Common;

namespace LayoutSupport
{
	internal static class ControlStateUpdater
	{
		public static void SetFormTexts(REXExtension ext, Form f)
		{
			SetControlTextsRecursive(ext, f.Controls, true);
		}
		public static void SetFormTexts(REXExtension ext, Form f, bool recursive)
		{
			SetControlTextsRecursive(ext, f.Controls, recursive);
		}
		public static void SetUserControlTexts(REXExtension ext, UserControl uc)
		{
			SetControlTextsRecursive(ext, uc.Controls, true);
		}
		public static void SetUserControlTexts(REXExtension ext, UserControl uc, bool recursive)
		{
			SetControlTextsRecursive(ext, uc.Controls, recursive);
		}
		public static void SetControlTexts(REXExtension ext, Control.ControlCollection controls)
		{
			// Only the given collection is handled; nested children keep their texts.
			SetControlTextsRecursive(ext, controls, false);
		}
		public static void SetControlTextsRecursive(REXExtension ext, Control.ControlCollection controls, bool recursive)
		{
			string unitKey;
			foreach (Control control in controls)
			{
				// Tag "UNIT_Length" gives key "Length"; untagged or other controls give "" and
				// keep their text.
				unitKey = GetUnitKeyFromTag(control.Tag);
				if ("" != unitKey)
					control.Text = ext.Units.DisplayName(unitKey);

				// A control is relabelled before its children are visited.
				if (recursive && control.Controls.Count > 0)
					SetControlTextsRecursive(ext, control.Controls, recursive);
			}
		}
		public static string GetUnitKeyFromTag(object tag)
		{
			if (tag != null)
			{
				string text = tag.ToString();
				// The length must exceed 5, so a bare "UNIT_" tag yields "" rather than an empty
				// key.
				if (text.Length > 5)
				{
					string prefix = text.Substring(0, 5);
					if ("UNIT_" == prefix)
						return text.Substring(5);
				}
			}
			return "";
		}
		public static void SetControlsEnabled(Control.ControlCollection controls, bool enabled)
		{
			NumericUpDown numeric;
			EditBox editBox;
			Label label;
			REXComboBox rexCombo;
			ComboBox combo;
			foreach (Control control in controls)
			{
				numeric = control as NumericUpDown;
				if (numeric != null)
				{
					numeric.Enabled = enabled;
					if (enabled)
						numeric.ForeColor = SystemColors.ControlText;
					else
						numeric.ForeColor = SystemColors.ControlDark;
				}

				editBox = control as EditBox;
				if (editBox != null)
				{
					// ReadOnly is set first, so edit boxes whose Enabled is skipped below still
					// have ReadOnly as their disable action unless enabling resets it to Disable.
					editBox.OnDisableAction = EditBox.EOnDisable.ReadOnly;
					// A null Tag or "UC_SectionDiam" leaves Enabled unchanged; only
					// OnDisableAction may change.
					if (editBox.Tag != null && editBox.Tag.ToString() != "UC_SectionDiam")
						editBox.Enabled = enabled;
					else if (enabled)
						editBox.OnDisableAction = EditBox.EOnDisable.Disable;
				}

				label = control as Label;
				if (label != null)
				{
					// Labels are never disabled; only their colour is greyed.
					if (enabled)
						label.ForeColor = SystemColors.ControlText;
					else
						label.ForeColor = SystemColors.ControlDark;
				}

				rexCombo = control as REXComboBox;
				if (rexCombo != null)
				{
					if (enabled)
					{
						rexCombo.Enabled = enabled;
						rexCombo.BackColor = SystemColors.Window;
						rexCombo.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Disable;
					}
					else
					{
						rexCombo.BackColor = SystemColors.Control;
						rexCombo.Enabled = enabled;
						rexCombo.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
					}
				}
				else
				{
					// The else limits this branch to controls that are not REXComboBox.
					combo = control as ComboBox;
					if (combo != null)
					{
						// A tagged combo box only changes colour; its Enabled state is left alone.
						if (combo.Tag != null)
						{
							if (enabled)
								combo.BackColor = SystemColors.Window;
							else
								combo.BackColor = SystemColors.Control;
						}
						else if (enabled)
						{
							combo.Enabled = enabled;
							combo.BackColor = SystemColors.Window;
						}
						else
						{
							combo.Enabled = enabled;
							combo.BackColor = SystemColors.Control;
						}
					}
				}

				// Recursion runs for every control, including ones already handled above.
				if (control.Controls.Count > 0)
					SetControlsEnabled(control.Controls, enabled);
			}
		}
		public static void SetControlsVisible(Control.ControlCollection controls, bool visible)
		{
			NumericUpDown numeric;
			EditBox editBox;
			Label label;
			ComboBox combo;
			foreach (Control control in controls)
			{
				numeric = control as NumericUpDown;
				if (numeric != null)
					numeric.Visible = visible;

				editBox = control as EditBox;
				if (editBox != null)
					editBox.Visible = visible;

				label = control as Label;
				if (label != null)
					label.Visible = visible;

				combo = control as ComboBox;
				if (combo != null)
					combo.Visible = visible;

				// Containers stay visible while their matching children are shown or hidden.
				if (control.Controls.Count > 0)
					SetControlsVisible(control.Controls, visible);
			}
		}
	}
}
