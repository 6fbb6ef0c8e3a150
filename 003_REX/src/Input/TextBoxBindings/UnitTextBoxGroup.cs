/*
 * Binds a fixed number of WinForms text boxes to indexed slots, checking input as it is typed and
 * keeping each slot's last accepted value. The mode given to the constructor sets the slot kind.
 * In Default mode, text is parsed as a number, converted from display to internal units through
 * the extension's Units service, checked against the limits and stored. In ByLcid mode, the raw
 * text is stored as typed. After boxes are registered, the group's change, focus and key handlers
 * colour each box, raise ValidValueChanged, InvalidValueChanged or FocusLeft, and rewrite a box
 * from its stored value when it is left.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Common;

namespace Input.TextBoxBindings
{
    class UnitTextBoxGroup
    {
        /// <summary>
        /// Holds one slot's state. NumericValue and the limits are in internal units, and TextValue
        /// is used only in ByLcid mode.
        /// </summary>
        class TextBoxEntry
        {
            public int DecimalPlaces;
            public bool HasMax, HasMin;
            public double MaxValue, MinValue, NumericValue;
            public string TextValue, UnitType;
            public TextBox Box;
        };
        /// <summary>
        /// Starts with two empty slots and is replaced only when the constructor gets a positive
        /// count. With a count of 0 or less, boxCount is 0 but the two null slots remain.
        /// </summary>
        private TextBoxEntry[] entries = new TextBoxEntry[2];
        public delegate void ValueChangedHandler(object sender, int indx, string text);
        public delegate void FocusLeftHandler(object sender, int indx);
        private event ValueChangedHandler invalidValueChanged;
        private event ValueChangedHandler validValueChanged;

        private event FocusLeftHandler focusLeft;

        int boxCount;
        /// <summary>
        /// Set around every Text write made by the group and while OnTextChanged runs, so that
        /// those writes and any writes made by event handlers are not checked again.
        /// </summary>
        bool updating;
        REXExtension rexExtension;
        /// <summary>
        /// Default means numeric slots and ByLcid means text slots. Getters and setters for the
        /// other kind do nothing and return 0.0, "" or false.
        /// </summary>
        CultureSources.CultureLoadMode valueKind;
        /// <summary>
        /// Taken once from the system culture and used both for parsing and for the decimal
        /// separator substitution.
        /// </summary>
        NumberFormatInfo numberFormat;

        public event ValueChangedHandler InvalidValueChanged
        {
            add { invalidValueChanged += value; }
            remove { invalidValueChanged -= value; }
        }
        public event ValueChangedHandler ValidValueChanged
        {
            add { validValueChanged += value; }
            remove { validValueChanged -= value; }
        }
        public event FocusLeftHandler FocusLeft
        {
            add { focusLeft += value; }
            remove { focusLeft -= value; }
        }

        /// <summary>
        /// A negative count is clamped to 0.
        /// </summary>
        public UnitTextBoxGroup(REXExtension extension, int CountTexBox, CultureSources.CultureLoadMode TypeDataBox)
        {
            rexExtension = extension;
            boxCount = (CountTexBox > 0) ? CountTexBox : 0;
            if (boxCount > 0)
            {
                valueKind = TypeDataBox;
                entries = new TextBoxEntry[boxCount];
            }
            numberFormat = CultureResources.CultureHelper.SystemCulture.NumberFormat;
        }

        /// <summary>
        /// Hooks the four handlers and fills the slot, or returns false without touching the box
        /// when the index is out of range. Every slot below the count must be registered before any
        /// registered box raises an event, because IndexOfBox and ResetColors read the Box of every
        /// slot.
        /// </summary>
        public bool RegisterBox( int index, TextBox box, bool hasMax, double maxValue, bool hasMin, double minValue, string unitType, int decimalPlaces)
        {
            if (IsValidIndex(index))
            {
                box.TextChanged += new EventHandler(OnTextChanged);
                box.LostFocus += new EventHandler(OnLostFocus);
                box.GotFocus += new EventHandler(OnGotFocus);
                box.PreviewKeyDown += new PreviewKeyDownEventHandler(OnPreviewKeyDown);
                entries[index] = new TextBoxEntry();
                entries[index].MaxValue = maxValue;
                entries[index].MinValue = minValue;
                entries[index].HasMax = hasMax;
                entries[index].HasMin = hasMin;
                entries[index].Box = box;
                entries[index].DecimalPlaces = decimalPlaces;
                entries[index].UnitType = unitType;
                return true;
            }
            return false;
        }
        /// <summary>
        /// Sets up a numeric box with limits, an empty unit type and 0 decimal places.
        /// </summary>
        public bool RegisterNumericBox(int index, TextBox box, bool hasMax, double maxValue, bool hasMin, double minValue)
        {
            return RegisterBox(index, box, hasMax, maxValue, hasMin, minValue, "", 0);
        }
        /// <summary>
        /// Sets up a unit-converted box with both limits off.
        /// </summary>
        public bool RegisterTextBox(int index, TextBox box, string unitType, int decimalPlaces)
        {
            return RegisterBox(index, box, false, 0.0d, false, 0.0d, unitType, decimalPlaces);
        }
        public bool RegisterPlainBox(int index, TextBox box)
        {
            return RegisterBox(index, box, false, 0.0d, false, 0.0d, "", 0);
        }

        /// <summary>
        /// The limit is compared with the converted internal value, so it is given in internal
        /// units. The enabled flag only turns the check on or off, and the stored limit is kept.
        /// </summary>
        public bool SetLimit(int index, bool enabled, double limit, bool isMax)
        {
            if (IsValidIndex(index))
            {
                if (isMax)
                {
                    entries[index].MaxValue = limit;
                    entries[index].HasMax = enabled;
                }
                else
                {
                    entries[index].MinValue = limit;
                    entries[index].HasMin = enabled;
                }
                return true;
            }
            return false;
        }
        public bool SetLimits(int index, bool hasMax, double maxValue, bool hasMin, double minValue)
        {
            if (IsValidIndex(index))
            {
                entries[index].MaxValue = maxValue;
                entries[index].MinValue = minValue;
                entries[index].HasMax = hasMax;
                entries[index].HasMin = hasMin;
                return true;
            }
            return false;
        }

        public int BoxCount()
        {
            return boxCount;
        }
        /// <summary>
        /// Returns the last value that passed the check, in internal units. Returns 0.0 for a bad
        /// index or in ByLcid mode.
        /// </summary>
        public double GetNumericValue(int index)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.Default)
                    return entries[index].NumericValue;
            }
            return 0.0;
        }
        public string GetTextValue(int index)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.ByLcid)
                    return entries[index].TextValue;
            }
            return "";
        }
        /// <summary>
        /// Converts the stored internal value to display units using the slot's unit type and
        /// decimal places.
        /// </summary>
        public double GetDisplayValue(int index)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.Default)
                {
                    TextBoxEntry temp = entries[index];
                    return rexExtension.Units.I2D(temp.NumericValue, temp.UnitType,
                        (double)(temp.DecimalPlaces), REXInterfaceType.Document);
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Gives the same result as GetTextValue.
        /// </summary>
        public string GetTextItem(int index)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.ByLcid)
                    return entries[index].TextValue;
            }
            return "";
        }


        /// <summary>
        /// Matches boxes by control Name, not by reference, so the first slot whose box has the
        /// same name is returned. Returns -1 when no slot matches.
        /// </summary>
        public int IndexOfBox(TextBox box)
        {
            for (int i = 0; i < boxCount; i++)
            {
                TextBox temp = entries[i].Box;
                if (box.Name.CompareTo(temp.Name) == 0)
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// Stores the internal value, then writes its formatted display form. The updating flag
        /// keeps this write from being checked, so the box is not recoloured.
        /// </summary>
        public bool SetNumericValue(int index, double value)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.Default)
                {
                    updating = true;
                    TextBoxEntry temp = entries[index];
                    temp.NumericValue = value;
                    value = rexExtension.Units.I2D(value, temp.UnitType,
                        (double)(temp.DecimalPlaces), REXInterfaceType.Document);
                    temp.Box.Text = rexExtension.Units.FormatDisplayValue(
                        temp.UnitType, value);
                    updating = false;
                    return true;
                }
            }
            return false;
        }
        public bool SetTextValue(int index, string text)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.ByLcid)
                {
                    updating = true;
                    TextBoxEntry temp = entries[index];
                    temp.TextValue = text;
                    temp.Box.Text = text;
                    updating = false;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Takes a value in display units, stores it converted to internal units with D2I, and
        /// shows the display value formatted.
        /// </summary>
        public bool SetDisplayValue(int index, double value)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.Default)
                {
                    updating = true;
                    TextBoxEntry temp = entries[index];
                    temp.NumericValue = rexExtension.Units.D2I(value, temp.UnitType,
                        (double)(temp.DecimalPlaces), REXInterfaceType.Document);
                    temp.Box.Text = rexExtension.Units.FormatDisplayValue(
                        temp.UnitType, value);
                    updating = false;
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Has the same effect as SetTextValue.
        /// </summary>
        public bool SetTextEntry(int index, string text)
        {
            if (IsValidIndex(index))
            {
                if (valueKind == CultureSources.CultureLoadMode.ByLcid)
                {
                    updating = true;
                    TextBoxEntry temp = entries[index];
                    temp.TextValue = text;
                    temp.Box.Text = text;
                    updating = false;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Clears only the text and leaves the stored value unchanged, so in Default mode the next
        /// focus loss writes the stored value back.
        /// </summary>
        public void ClearBox(int index)
        {
            if (IsValidIndex(index))
            {
                updating = true;
                TextBoxEntry temp = entries[index];
                temp.Box.Text = "";
                updating = false;
            }
        }

        void OnTextChanged(object sender, EventArgs e)
        {
            if (updating) return;
            updating = true;
            TextBox tb = (TextBox)sender;
            int n = IndexOfBox(tb);
            if (0 <= n)
            {
                // ValidateBox has already stored the value and coloured the box by the time either
                // event is raised.
                if (!ValidateBox(n))
                {
                    if (invalidValueChanged != null)
                        invalidValueChanged(sender, n, tb.Text);
                }
                else
                {
                    if (validValueChanged != null)
                        validValueChanged(sender, n, tb.Text);
                }
            }
            updating = false;
        }

        /// <summary>
        /// Returns all slots to the window colour, then rewrites this box from its stored value, so
        /// in Default mode text that was rejected reverts. Example: with 5 stored, typing "abc"
        /// turns the box red, and leaving the box shows 5 again.
        /// </summary>
        void OnLostFocus(object sender, EventArgs e)
        {
            TextBox tb = (TextBox)sender;
            int n = IndexOfBox(tb);
            if (0 <= n)
            {
                ResetColors(n);
                if (focusLeft != null)
                    focusLeft(sender, n);
            }
        }

        void OnGotFocus(object sender, EventArgs e)
        {
            TextBox tb = (TextBox)sender;
            int n = IndexOfBox(tb);
            if (0 <= n)
                MarkFocused(n);
        }

        void OnPreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            // Enter runs the same handling as leaving the box, without moving focus: the text is
            // refreshed and FocusLeft is raised.
            if (e.KeyCode == Keys.Return)
                OnLostFocus(sender, e);
        }

        /// <summary>
        /// Accepts the text and stores it only if it parses and, after conversion, lies within each
        /// enabled limit, with both limits inclusive. A parse failure leaves both flags false.
        /// Example: with limits 0 and 10, a converted 10 passes, while 10.01 fails and NumericValue
        /// keeps its earlier value.
        /// </summary>
        bool ValidateBox(int index)
        {
            TextBoxEntry temp = entries[index];
            TextBox tb = temp.Box;
            string sText = tb.Text;
            bool[] bRes = new bool[2];
            if (valueKind == CultureSources.CultureLoadMode.Default)
            {
                double dCurResult;
                // Example: with ',' as the system separator, "2.5" becomes "2,5" and parses as
                // 2.5. Because both ',' and '.' become the decimal separator, "1,234.5" ends up
                // with two separators and fails to parse.
                if (double.TryParse(NormalizeDecimalSeparator(sText), NumberStyles.Number,
                    numberFormat, out dCurResult))
                {
                    dCurResult = rexExtension.Units.D2I(dCurResult, temp.UnitType,
                        (double)(temp.DecimalPlaces), REXInterfaceType.Document);
                    if (temp.HasMax)
                    {
                        if (dCurResult <= temp.MaxValue)
                            bRes[0] = true;
                    }
                    else
                        bRes[0] = true;
                    if (temp.HasMin)
                    {
                        if (dCurResult >= temp.MinValue)
                            bRes[1] = true;
                    }
                    else
                        bRes[1] = true;

                    if (bRes[0] && bRes[1])
                        temp.NumericValue = dCurResult;
                }
            }
            else
            {
                // Text mode accepts any text, including an empty box.
                bRes[0] = true;
                bRes[1] = true;
                temp.TextValue = sText;
            }

            // Disabled boxes keep their colour, but the result is still returned.
            if (bRes[0] && bRes[1])
            {
                if (tb.Enabled)
                    tb.BackColor = Color.FromArgb(0, 255, 0);
                return true;
            }
            if (tb.Enabled)
                tb.BackColor = Color.FromArgb(255, 0, 0);
            return false;
        }

        void MarkFocused(int index)
        {
            TextBox tb = entries[index].Box;
            if (tb.Enabled)
                tb.BackColor = Color.FromArgb(0, 255, 0);
        }

        /// <summary>
        /// Resets the enabled boxes of all slots, then refreshes only the given slot.
        /// </summary>
        void ResetColors(int index)
        {
            for (int i = entries.GetLowerBound(0); i <= entries.GetUpperBound(0); i++)
            {
                TextBox tb = entries[i].Box;
                if (tb.Enabled)
                    tb.BackColor = SystemColors.Window;
            }
            RefreshDisplay(index);
        }

        /// <summary>
        /// Writes the stored internal value back in display form. In ByLcid mode this does nothing,
        /// so text slots keep what was typed.
        /// </summary>
        void RefreshDisplay(int index)
        {
            if (valueKind == CultureSources.CultureLoadMode.Default)
            {
                updating = true;
                TextBoxEntry temp = entries[index];
                double dCurResult = rexExtension.Units.I2D(temp.NumericValue, temp.UnitType,
                    (double)(temp.DecimalPlaces), REXInterfaceType.Document);
                temp.Box.Text = rexExtension.Units.FormatDisplayValue(
                    temp.UnitType, dCurResult);
                updating = false;
            }
        }


        /// <summary>
        /// Checks the index against the array bounds, not against boxCount.
        /// </summary>
        bool IsValidIndex(int index)
        {
            if ((index >= entries.GetLowerBound(0)) && (index <= entries.GetUpperBound(0)))
                return true;
            return false;
        }

        /// <summary>
        /// Replaces each ',' or '.' with the culture's decimal separator and copies every other
        /// character unchanged. An empty input gives an empty result.
        /// </summary>
        string NormalizeDecimalSeparator(string input)
        {
            string result = "";
            for (int i = 0; i < input.Length; i++)
            {
                string symbol = input.Substring(i, 1);
                if (("," == symbol) || ("." == symbol))
                    symbol = numberFormat.NumberDecimalSeparator;
                result = result.Insert(result.Length, symbol);
            }
            return result;
        }

    }
}
