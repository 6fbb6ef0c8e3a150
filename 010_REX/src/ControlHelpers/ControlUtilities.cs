//Тут фунции, которые предназначены для печати пользовательских строк, из аттрибута TAG
//Данные вынесены из основного интерфейса REX для автоматизации работы над мультиязычностью.

// - установить txt всем контроллам рекурсивно для строк вида UNIT_<строка>

using System.Windows.Forms;
using Autodesk.REX.Controls.CREXEditbox;
using System.Drawing;

using REX.Common;
using Autodesk.REX.Common;

namespace ControlHelpers
{
    /// <summary>
    /// Статический класс, используется для установки строк интерфейса пользователя из кода
    /// </summary>
    internal static class ControlUtilities
    {

        //Проходит по всей форме форму(controls) и ставит name
        //Использовать для форм
        public static void ApplyFormLabels(REXExtension extension, Form form) 
        {
            // Walks the form's whole control tree, including controls nested inside containers.
            ApplyLabelsRecursive(extension, form.Controls, true);
        }

        public static void ApplyFormLabelsWithFlag(REXExtension extension, Form form, bool recursive)
        {
            // With recursive false only the form's direct children get labels, and controls nested
            // in containers keep their text.
            ApplyLabelsRecursive(extension, form.Controls, recursive);
        }

        //Использовать для UserControl (обощенный)
        public static void ApplyUserControlLabels(REXExtension extension, UserControl control)
        {
            ApplyLabelsRecursive(extension, control.Controls, true);
        }

        public static void ApplyUserControlLabelsWithFlag(REXExtension extension, UserControl control, bool recursive)
        {
            ApplyLabelsRecursive(extension, control.Controls, recursive);
        }

        /// <summary>
        /// Only the given collection is processed; the children of these controls are not visited.
        /// </summary>
        public static void ApplyControlLabels(REXExtension extension, Control.ControlCollection controls)
        {
            ApplyLabelsRecursive(extension, controls, false);
        }

        //Конечная функция
        public static void ApplyLabelsRecursive(REXExtension extension, Control.ControlCollection controls, bool recursive) 
        {
            string s1;
            foreach (Control tmpC in controls)
            {                         
                // A control whose Tag is null or lacks the UNIT_ prefix yields an empty string and
                // keeps its existing Text.
                s1 = GetUnitNameFromTag(tmpC.Tag); 
                if ("" != s1)
                {                    
                    // The part after UNIT_ is passed to the extension's Units.DisplayName, and the
                    // result replaces the control's text; for Tag "UNIT_Length" the name passed is
                    // "Length".
                    tmpC.Text = extension.Units.DisplayName(s1);
                }
                // Children are visited only when recursion is on, and a control's own text is set
                // before its children's.
                if (recursive)
                {
                    if (tmpC.Controls.Count > 0)
                    {
                        ApplyLabelsRecursive(extension, tmpC.Controls, recursive);
                    }
                }
            }
        }

        //Проверяет и модифицирует строку для REX
        public static string GetUnitNameFromTag(object tag)
        {
            if (tag != null)
            {
                string tmpStr = tag.ToString();
                // The length must exceed five, so a Tag of exactly "UNIT_" gives no name; the
                // prefix comparison is case-sensitive.
                if (tmpStr.Length > 5)
                {
                    string s1 = tmpStr.Substring(0, 5);
                    if ("UNIT_" == s1)
                    {
                        // Strips the five-character prefix: "UNIT_Diameter" returns "Diameter".
                        return tmpStr.Substring(5);
                    }                    
                }
            }
            // An empty string, not null, means no unit name applies; ApplyLabelsRecursive compares
            // the result against "".
            return "";
        }

        //Рекурсивная функция для выключения/включения контроллов на форме формы и ее панелях рекурсивно
        //Параметр enabled = true -> переводит в enable
        public static void SetControlsEnabled(Control.ControlCollection controls, bool enabled)
        {
            // Each control goes through the NumericUpDown, EditBox, Label and combo box checks
            // independently, so a control matching several casts gets each treatment. Its children
            // are then visited whatever its type.
            foreach (Control C in controls)
            {
                NumericUpDown n = C as NumericUpDown;
                if (n != null)
                {
                    // Besides Enabled, the fore colour switches between the normal and the dimmed
                    // system text colour.
                    n.Enabled = enabled;
                    if (enabled)
                    {
                        n.ForeColor = SystemColors.ControlText;
                    }
                    else
                    {
                        n.ForeColor = SystemColors.ControlDark;
                    }
                }

                EditBox eb = C as EditBox;
                if (eb != null)
                {
                    // Every EditBox first gets the blanking disable action, whatever its Tag.
                    eb.OnDisableAction = EditBox.EOnDisable.eEBdaBlank;
                    // Only an edit box whose Tag is set and differs from "UC_SectionDiam" changes
                    // Enabled. An untagged box, or the one tagged "UC_SectionDiam", keeps its
                    // current Enabled state; when enabling, only its disable action is reset to
                    // none.
                    if (eb.Tag != null && eb.Tag.ToString() != "UC_SectionDiam")
                    {
                        eb.Enabled = enabled;
                    }
                    else if (enabled)
                    {
                        eb.OnDisableAction = EditBox.EOnDisable.eEBdaNone;
                    }               
                }
                
                // Labels keep their Enabled value; only their fore colour shows the state.
                Label l = C as Label;
                if (l != null)
                {                    
                    if (enabled)
                    {
                        l.ForeColor = SystemColors.ControlText;
                    }
                    else
                    {
                        l.ForeColor = SystemColors.ControlDark;
                    }
                }

                // A REX combo box has Enabled, background colour and disable action set together.
                // The else branch below handles only combo boxes that are not REXComboBox.
                Autodesk.REX.Controls.REXComboBox c4 = C as Autodesk.REX.Controls.REXComboBox;
                if (c4 != null)
                {
                    if (enabled)
                    {
                        c4.Enabled = enabled;
                        c4.BackColor = SystemColors.Window;
                        c4.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.eEBdaNone;
                    }
                    else
                    {
                        c4.BackColor = SystemColors.Control;
                        c4.Enabled = enabled;
                        c4.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.eEBdaBlank;
                    }
                }
                else
                {
                    // For a plain ComboBox, a non-null Tag means only the background colour
                    // changes and Enabled is left alone. Untagged combo boxes are enabled or
                    // disabled as well.
                    ComboBox c = C as ComboBox;
                    if (c != null)
                    {
                        if (c.Tag != null)
                        {
                            if (enabled)
                            {                                
                                c.BackColor = SystemColors.Window;
                            }
                            else
                            {
                                c.BackColor = SystemColors.Control;
                            }
                        }
                        else
                        {
                            if (enabled)
                            {
                                c.Enabled = enabled;
                                c.BackColor = SystemColors.Window;
                            }
                            else
                            {
                                c.Enabled = enabled;
                                c.BackColor = SystemColors.Control;
                            }
                        }
                    }
                }

                // Recursion covers controls of every type, so the children of a container are
                // processed even when the container itself was not changed.
                if (C.Controls.Count > 0)
                {
                    SetControlsEnabled(C.Controls, enabled);
                }
            }
        }


        //Рекурсивная функция для скрытия/показа контроллов на форме формы и ее панелях рекурсивно
        //Параметр show = true -> Visible = true (показывает)
        public static void SetControlsVisible(Control.ControlCollection controls, bool show)
        {
            // Only NumericUpDown, EditBox, Label and ComboBox controls change Visible. Other
            // controls, containers included, keep their visibility, but their children are still
            // visited.
            foreach (Control C in controls)
            {
                NumericUpDown n = C as NumericUpDown;
                if (n != null)
                {                    
                    n.Visible = show;
                }

                EditBox eb = C as EditBox;
                if (eb != null)
                {
                    eb.Visible = show;
                }
                
                Label l = C as Label;
                if (l != null)
                {
                    l.Visible = show;
                }

                ComboBox c = C as ComboBox;
                if (c != null)
                {
                    c.Visible = show;
                }

                if (C.Controls.Count > 0)
                {
                    SetControlsVisible(C.Controls, show);
                }
            }
        }


    }

}
