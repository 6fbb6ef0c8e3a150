/*
 * Walks WinForms control trees to put unit display names into control captions and to switch
 * groups of controls between enabled and disabled, or visible and hidden. A control takes part in
 * unit naming through a Tag string that begins with "UNIT_". The rest of that tag goes to the
 * extension's unit service, and the result becomes the control's text. All the Apply overloads
 * funnel into ApplyUnitNamesRecursive and differ only in where the collection comes from and
 * whether child containers are visited. The enable and visibility helpers always descend into
 * children.
 */
namespace ControlUnitHelpers
{
	using System.Drawing;
	using System.Windows.Forms;
	using Autodesk.REX.Controls;
	using Autodesk.REX.Controls.Common;
	using Autodesk.REX.Controls.CREXEditbox;
	using REX.Common;
	using REX.Common.Geometry;
	
	
	internal static class ControlExtensions
	{
		public static void ApplyUnitNamesToForm(REXExtension extension, Form form)
		{
			ApplyUnitNamesRecursive(extension, form.Controls, true);
		}

		public static void ApplyUnitNamesToFormRecursive(REXExtension extension, Form form, bool recursive)
		{
			ApplyUnitNamesRecursive(extension, form.Controls, recursive);
		}

		public static void ApplyUnitNamesToUserControl(REXExtension extension, UserControl userControl)
		{
			ApplyUnitNamesRecursive(extension, userControl.Controls, true);
		}

		public static void ApplyUnitNamesToUserControlRecursive(REXExtension extension, UserControl userControl, bool recursive)
		{
			ApplyUnitNamesRecursive(extension, userControl.Controls, recursive);
		}

		/// <summary>
		/// Only the given collection is touched, so nested containers keep their captions.
		/// </summary>
		public static void ApplyUnitNamesToControls(REXExtension extension, Control.ControlCollection controls)
		{
			ApplyUnitNamesRecursive(extension, controls, false);
		}

		/// <summary>
		/// Depth-first: a container's own text is set before its children are visited, and a
		/// control whose tag yields an empty unit name keeps its current text.
		/// </summary>
		public static void ApplyUnitNamesRecursive(REXExtension extension, Control.ControlCollection controls, bool recursive)
		{
			string text;
			foreach (Control item in controls)
			{
				text = GetUnitNameFromTag(item.Tag);
				if ("" != text)
				{
					item.Text = extension.Units.DisplayName(text);
				}
				if (recursive && item.Controls.Count > 0)
				{
					ApplyUnitNamesRecursive(extension, item.Controls, recursive);
				}
			}
		}

		/// <summary>
		/// Returns the part after "UNIT_"; for example, tag "UNIT_Length" gives "Length". A null
		/// tag, any other prefix, or a tag of five characters or fewer gives an empty string, so a
		/// bare "UNIT_" also yields nothing.
		/// </summary>
		public static string GetUnitNameFromTag(object tag)
		{
			if (tag != null)
			{
				string text = tag.ToString();
				if (text.Length > 5)
				{
					string prefix = text.Substring(0, 5);
					if ("UNIT_" == prefix)
					{
						return text.Substring(5);
					}
				}
			}
			return "";
		}
		/// <summary>
		/// The type tests are not exclusive and each matching branch runs. NumericUpDown, Label and
		/// combo boxes also get normal or greyed colours, so the state shows even where Enabled
		/// itself is not changed.
		/// </summary>
		public static void SetControlsEnabled(Control.ControlCollection controls, bool enabled)
		{
			foreach (Control item in controls)
			{
				NumericUpDown numericUpDown = item as NumericUpDown;
				if (numericUpDown != null)
				{
					numericUpDown.Enabled = enabled;
					if (enabled)
					{
						numericUpDown.ForeColor = SystemColors.ControlText;
					}
					else
					{
						numericUpDown.ForeColor = SystemColors.ControlDark;
					}
				}
				EditBox ctrl_Editbox = item as EditBox;
				if (ctrl_Editbox != null)
				{
					// The edit box is first set to EnableTrue. A box that has no tag or is tagged
					// "UC_SectionDiam" never has Enabled changed here; it is only switched back to
					// the Default action when enabling.
					ctrl_Editbox.OnDisableAction = EditBox.EOnDisable.EnableTrue;
					if (((Control)ctrl_Editbox).Tag != null && ((Control)ctrl_Editbox).Tag.ToString() != "UC_SectionDiam")
					{
						ctrl_Editbox.Enabled = enabled;
					}
					else if (enabled)
					{
						ctrl_Editbox.OnDisableAction = EditBox.EOnDisable.Default;
					}
				}
				Label label = item as Label;
				if (label != null)
				{
					if (enabled)
					{
						label.ForeColor = SystemColors.ControlText;
					}
					else
					{
						label.ForeColor = SystemColors.ControlDark;
					}
				}
				// REXComboBox is tested first, and the plain ComboBox branch sits in the else. For
				// a plain combo box, a non-null tag means only the background colour changes and
				// Enabled is left as it is.
				REXComboBox rEXComboBox = item as REXComboBox;
				if (rEXComboBox != null)
				{
					if (enabled)
					{
						rEXComboBox.Enabled = enabled;
						((Control)rEXComboBox).BackColor = SystemColors.Window;
						rEXComboBox.OnDisableAction = EOnDisable.Default;
					}
					else
					{
						((Control)rEXComboBox).BackColor = SystemColors.Control;
						rEXComboBox.Enabled = enabled;
						rEXComboBox.OnDisableAction = EOnDisable.EnableTrue;
					}
				}
				else
				{
					ComboBox comboBox = item as ComboBox;
					if (comboBox != null)
					{
						if (comboBox.Tag != null)
						{
							if (enabled)
							{
								comboBox.BackColor = SystemColors.Window;
							}
							else
							{
								comboBox.BackColor = SystemColors.Control;
							}
						}
						else if (enabled)
						{
							comboBox.Enabled = enabled;
							comboBox.BackColor = SystemColors.Window;
						}
						else
						{
							comboBox.Enabled = enabled;
							comboBox.BackColor = SystemColors.Control;
						}
					}
				}
				if (item.Controls.Count > 0)
				{
					SetControlsEnabled(item.Controls, enabled);
				}
			}
		}

		/// <summary>
		/// Only NumericUpDown, EditBox, Label and ComboBox controls get Visible set. Other
		/// controls, such as panels, keep their visibility, but their children are still visited.
		/// </summary>
		public static void SetControlsVisible(Control.ControlCollection controls, bool visible)
		{
			foreach (Control item in controls)
			{
				NumericUpDown numericUpDown = item as NumericUpDown;
				if (numericUpDown != null)
				{
					numericUpDown.Visible = visible;
				}
				EditBox editBox = item as EditBox;
				if (editBox != null)
				{
					((Control)editBox).Visible = visible;
				}
				Label label = item as Label;
				if (label != null)
				{
					label.Visible = visible;
				}
				ComboBox comboBox = item as ComboBox;
				if (comboBox != null)
				{
					comboBox.Visible = visible;
				}
				if (item.Controls.Count > 0)
				{
					SetControlsVisible(item.Controls, visible);
				}
			}
		}
	}
}
