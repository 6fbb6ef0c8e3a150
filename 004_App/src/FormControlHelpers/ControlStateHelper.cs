/*
 * Static helpers that switch WinForms controls between usable and greyed states, keeping a combo
 * box's last selection in its Tag so it can be restored.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Common;

using REX.Common;
using REX.Common.Engine.Controls;
using ImageComboControls;
using REX.DSteelConnBeamData;

namespace FormControlHelpers
{
  internal class ControlStateHelper
  {
    /// <summary>
    /// Sets the enabled status of a combobox while setting its value by default
    /// </summary>
    /// <param name="comboBox">The combobox to set</param>
    /// <param name="isEnabled">The enabled status to set</param>
    public static void ApplyEnabledState(ComboBox comboBox, bool isEnabled, bool abolish)
    {
      // On re-enable this restores the index saved in Tag, or else the first item; Tag must hold a
      // value Convert.ToInt16 accepts.
      if (isEnabled && !comboBox.Enabled)
      {
        comboBox.BackColor = System.Drawing.SystemColors.Window;
        if (comboBox.Tag != null)
          comboBox.SelectedIndex = (int)Convert.ToInt16(comboBox.Tag);
        else if (comboBox.Items.Count > 0)
          comboBox.SelectedIndex = 0;
      }

      // Disabling saves the selection before clearing it, so the selection survives a disable and
      // enable round trip.
      if (!isEnabled)
      {
        if (comboBox.SelectedIndex != -1)
          comboBox.Tag = comboBox.SelectedIndex;
        comboBox.BackColor = System.Drawing.SystemColors.Control;
        comboBox.SelectedIndex = -1;
      }

      // abolish keeps the box disabled even when isEnabled is true, so a later call with isEnabled
      // still finds it disabled and restores again.
      comboBox.Enabled = isEnabled && ! abolish;
    }
    /// <summary>
    /// Despite its name, readOnly true enables the controls and false greys them; the recursion
    /// reaches nested controls, such as those inside group boxes.
    /// </summary>
    public static void SetControlsEnabled( Control.ControlCollection cc, bool readOnly)
    {
      REXEditBox ebox;
      Label lbl;
      ImageComboBox cbox;
      CheckBox ckb;
      GroupBox gbox;

      foreach (Control c in cc)
      {
        ebox = c as REXEditBox;
        if (ebox != null)
          ebox.Enabled = readOnly;

        lbl = c as Label;
        if ( lbl != null)
          lbl.ForeColor = readOnly ? SystemColors.ControlText : SystemColors.ControlDark;

        cbox = c as ImageComboBox;
        if (cbox != null)
          cbox.Enabled = readOnly;

        ckb = c as CheckBox;
        if (ckb != null)
        {
          ckb.Enabled = readOnly;
          ckb.ForeColor = readOnly ? SystemColors.ControlText : SystemColors.ControlDark;;
        }
        gbox = c as GroupBox;
        if (gbox != null)
        {
          gbox.Enabled = readOnly;
        }

        if (c.Controls.Count > 0)
          SetControlsEnabled(c.Controls, readOnly);
      }
    }

  }
}
