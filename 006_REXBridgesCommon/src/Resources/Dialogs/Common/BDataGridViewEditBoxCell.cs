/*
 * A DataGridView cell holding numbers or text, edited and painted with a unit-aware edit box.
 * Numeric values are converted to display units by the extension's UnitsBridge when read in
 * GetValue, and back when written in SetValue. Formatting and parsing go through the owning
 * column's shared ParsingControl, after Initialize copies this cell's unit type and units
 * definition into it. Idle cells are drawn by rendering the column's off-screen PaintingControl
 * into a bitmap, and only background and border are drawn while the cell is being edited. Editing
 * starts in InitializeEditingControl, which records the grid's edit box in EditingControlCore, and
 * ends in DetachEditingControl, which writes back a changed value and clears the editor. Stored
 * values may be IBEditBoxItem wrappers, whose value, validation and error text are unwrapped on
 * read and followed through an event subscription.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Drawing;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Geometry;
using DisplayDefinition = REX.Common.REXDFM.DisplayDefinition;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BDataGridViewEditBoxCell : BDataGridViewCell
    {
        /// <summary>
        /// Set for the duration of OnPaint, so any nested paint call made while drawing does
        /// nothing.
        /// </summary>
        private bool _reenterPaint;
        private UserValidation _ParsingUserValidation;
        /// <summary>
        /// The edit box currently editing this cell, or null when not editing. OnPaint uses it to
        /// decide whether to draw text, and SetValue uses it to compare old and new values.
        /// </summary>
        private BEditBox _EditingControlCore;
        /// <summary>
        /// Cached editor type, cleared when UnitType changes so EditType recomputes it.
        /// </summary>
        private Type _EditType;
        private BUnitType _UnitType = BUnitType.Length;
        private DisplayDefinition _UnitsDefinition;
        private IBEditBoxItem _EditBoxItem;

        public BDataGridViewEditBoxCell()
        {
        }

        protected static Rectangle GetAdjustedBounds(Control control, Rectangle bounds, DataGridViewCellStyle cellStyle)
        {
            // Vertical alignment is applied only when the cell is more than 4 pixels taller than
            // the control. Example: Y=10, H=30 and a control 20 high give Y=12 and H=27. Middle
            // alignment then gives Y=12+(27-20)/2=15, bottom alignment gives Y=19, and top
            // alignment keeps 12.
            if (bounds.Height - 4 > control.Height)
            {
                bounds.Y = bounds.Y + 2;
                bounds.Height = bounds.Height - 3;
                switch (cellStyle.Alignment)
                {
                    case DataGridViewContentAlignment.MiddleLeft:
                    case DataGridViewContentAlignment.MiddleCenter:
                    case DataGridViewContentAlignment.MiddleRight:
                        {
                            bounds.Y = bounds.Y + (bounds.Height - control.Height) / 2;
                            break;
                        }
                    case DataGridViewContentAlignment.BottomLeft:
                    case DataGridViewContentAlignment.BottomCenter:
                    case DataGridViewContentAlignment.BottomRight:
                        {
                            bounds.Y = bounds.Y + (bounds.Height - control.Height);
                            break;
                        }
                }
            }
            // A 3-pixel inset on each side is always applied, whatever the height.
            bounds.X = bounds.X + 3;
            bounds.Width = bounds.Width - 6;
            return bounds;
        }

        protected static Color Initialize(BEditBox editBox, DataGridViewCellStyle cellStyle, DataGridViewElementStates cellState, RightToLeft rightToLeft)
        {
            bool cellSelected = ((cellState & DataGridViewElementStates.Selected) != 0);
            editBox.TextAlign = BDataGridView.GetHorizontalAlignment(cellStyle.Alignment);
            editBox.Font = cellStyle.Font;
            editBox.RightToLeft = rightToLeft;
            Color backColor = cellStyle.BackColor;
            Color foreColor = cellStyle.ForeColor;
            // Selected cells use the selection colours; the returned back colour lets OnPaint fill
            // the background to match.
            if (cellSelected)
            {
                backColor = cellStyle.SelectionBackColor;
                foreColor = cellStyle.SelectionForeColor;
            }
            editBox.BackColor = backColor;
            editBox.ForeColor = foreColor;
            return backColor;
        }

        /// <summary>
        /// Copies unit type, units definition, value and presentation settings. The cached editor
        /// type and editing state are not copied, and Extension is copied only when an extension
        /// parent object is set.
        /// </summary>
        public override object Clone()
        {
            BDataGridViewEditBoxCell dataGridViewCell = new BDataGridViewEditBoxCell();
            dataGridViewCell._UnitType = _UnitType;
            dataGridViewCell.ContextMenuStrip = this.ContextMenuStrip;
            dataGridViewCell.ErrorText = this.ErrorText;
            if (((IBExtensionChildObject)this).ExtensionParentObject != null)
            {
                dataGridViewCell.Extension = this.Extension;
            }
            dataGridViewCell.Tag = this.Tag;
            dataGridViewCell.Value = this.Value;
            dataGridViewCell.UnitsDefinition = UnitsDefinition;
            return dataGridViewCell;
        }

        public override void DetachEditingControl()
        {
            if (EditingControlCore != null)
            {
                BEditBox editBox = EditingControlCore;
                IBDataGridViewUnitObjectEditingControl editor = editBox as IBDataGridViewUnitObjectEditingControl;
                // Cleared before the write, so SetValue skips its old-value comparison and always
                // stores the committed value.
                EditingControlCore = null;
                // Only a changed edit is committed. After ValidateControl2(true), numeric cells
                // store CorrectValue2 and text cells store CorrectText.
                if (editor.EditingControlValueChanged)
                {
                    editBox.ValidateControl2(true);
                    object val = (ValueType.IsDoubleType()) ? editBox.CorrectValue2 : (object)editBox.CorrectText;
                    SetValue(RowIndex, val);
                }
                // The edit box is shared by the grid, so this cell's validation, error text,
                // remembered values and formatted value are cleared before another cell uses it.
                editBox.SetUserValidation(null);
                editBox.SetErrorText(null);
                editBox.ClearCorrectValues();
                editor.EditingControlFormattedValue = null;
            }
            base.DetachEditingControl();
        }

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            object result = null;
            // Row -1 falls back to base formatting. A null value, or a column that is not a
            // BDataGridViewEditBoxColumn, yields null.
            if (rowIndex > -1)
            {
                BDataGridViewEditBoxColumn c = OwningColumn as BDataGridViewEditBoxColumn;
                if ((c != null) && (value != null))
                {
                    // ParsingControl is shared by the whole column, so it is reconfigured with
                    // this cell's units before every format.
                    Initialize(c.ParsingControl);
                    if (this.ValueType.IsDoubleType())
                    {
                        double val = value.AsDouble();
                        result = c.ParsingControl.ValueFormat(val);
                    }
                    else
                    {
                        string val = value.AsString();
                        result = c.ParsingControl.ValueFormat(val);
                    }
                }
            }
            else
            {
                result = base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
            }
            return result;
        }

        protected override object GetValue(int rowIndex)
        {
            object result = (rowIndex > -1) ? base.GetValue(rowIndex) : null;

            // A stored IBEditBoxItem is refreshed and unwrapped, and its UserValidation replaces
            // the cell's own.
            IBEditBoxItem option = result as IBEditBoxItem;
            if (option != null)
            {
                option.Refresh();
                result = option.Value;
                UserValidation = option.UserValidation;
            }
            // Set on every read, and set to null for plain values, so the error-text subscription
            // always follows the value read last.
            EditBoxItemCore = option;
            // Numeric values reach the grid in display units.
            if ((rowIndex > -1) && result.IsDouble())
            {
                double val = result.AsDouble();
                result = Extension.UnitsBridge.AsDisplay(val, UnitType);
            }
            return result;
        }

        /// <summary>
        /// Raw stored value, with no unwrapping or unit conversion; ValueBase reads through this.
        /// </summary>
        protected virtual object GetValueBase(int rowIndex)
        {
            object result = base.GetValue(rowIndex);
            return result;
        }

        protected virtual void Initialize(BEditBox editBox)
        {
            editBox.UnitType = UnitType;
            // The units definition is assigned only when it differs from the one the box already
            // holds.
            if (editBox.UnitsDefinition == null || !editBox.UnitsDefinition.Equals(UnitsDefinition))
            {
                editBox.UnitsDefinition = UnitsDefinition;
            }
            if (Extension != null)
            {
                editBox.UpdateDFM(false);
            }
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
            BEditBox editBox = DataGridView.EditingControl as BEditBox;
            // An editor recorded earlier, for example by PositionEditingControl, is kept.
            if (EditingControlCore == null)
            {
                EditingControlCore = editBox;
            }
            if (editBox != null)
            {
                // The cell is styled as displayed and visible but not selected, so the editor gets
                // the normal colours.
                BDataGridViewEditBoxCell.Initialize(editBox, dataGridViewCellStyle, DataGridViewElementStates.Displayed | DataGridViewElementStates.Visible, DataGridView.RightToLeft);
                Initialize(editBox);
                if (Extension != null)
                {
                    // Registers this cell's user validation with the extension's DFM for this edit
                    // box.
                    Extension.DFM.SetUserValidFunction(editBox, UserValidation);
                }
                // Clears the previous cell's contents before the formatted text is loaded through
                // the editing-control interface.
                editBox.Reset();
                string text = initialFormattedValue as string;
                IBDataGridViewUnitObjectEditingControl e2 = (IBDataGridViewUnitObjectEditingControl)editBox;
                e2.EditingControlFormattedValue = text;

                // The hosting panel takes the editor's background so no differently coloured
                // margin shows.
                DataGridView.EditingPanel.BackColor = editBox.BackColor;
            }
        }

        protected override void OnPaint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            if (!_reenterPaint)
            {
                _reenterPaint = true;
                Point ptCurrentCell = DataGridView.CurrentCellAddress;
                // A cell counts as edited only if it is the grid's current cell and an editor is
                // attached.
                bool cellCurrent = ptCurrentCell.Y == rowIndex && ptCurrentCell.X == ColumnIndex;
                bool cellEdited = cellCurrent && EditingControlCore != null;
                BDataGridViewEditBoxColumn column = OwningColumn as BDataGridViewEditBoxColumn;
                BEditBox editBox = column.PaintingControl;
                // Parented to the grid but placed above its top edge, so it is never visible and
                // only serves as a source for the bitmap.
                editBox.Parent = OwningColumn.DataGridView;
                editBox.Location = new Point(0, -editBox.Height - 100);
                Color backColor = Initialize(editBox, cellStyle, cellState, column.DataGridView.RightToLeft);
                this.Initialize(editBox);

                Rectangle bounds = cellBounds;
                Rectangle borderWidths = base.BorderWidths(advancedBorderStyle);
                bounds.Offset(borderWidths.Left, borderWidths.Top);
                bounds.Width = bounds.Width - (borderWidths.Width - borderWidths.Left);
                bounds.Height = bounds.Height - (borderWidths.Height - borderWidths.Top);

                // Fill the background
                using (Brush backBrush = new SolidBrush(backColor))
                {
                    graphics.FillRectangle(backBrush, bounds);
                }

                // While editing, the live editor covers the cell, so only background and border
                // are drawn.
                if (!cellEdited)
                {
                    if (cellStyle.Padding != Padding.Empty)
                    {
                        // Right-to-left grids offset by the right padding instead of the left.
                        if (this.DataGridView.RightToLeft == RightToLeft.Yes)
                        {
                            bounds.Offset(cellStyle.Padding.Right, cellStyle.Padding.Top);
                        }
                        else
                        {
                            bounds.Offset(cellStyle.Padding.Left, cellStyle.Padding.Top);
                        }
                        bounds.Width = bounds.Width - cellStyle.Padding.Horizontal;
                        bounds.Height = bounds.Height - cellStyle.Padding.Vertical;
                    }
                    string text = formattedValue as string;
                    editBox.Reset();
                    // Null or empty text leaves the box in its reset state.
                    if (!string.IsNullOrEmpty(text))
                    {
                        editBox.Text = text;
                    }
                    editBox.BackColor = backColor;
                    bounds = GetAdjustedBounds(editBox, bounds, cellStyle);
                    editBox.Width = bounds.Width;
                    Rectangle rect = new Rectangle(0, 0, bounds.Width, bounds.Height);
                    // Bitmap cannot be created with a zero size, so cells 6 pixels wide or
                    // narrower, which have no width left after the insets, skip drawing.
                    if ((rect.Height > 0) && (rect.Width > 0))
                    {
                        using (Bitmap bitmap = new Bitmap(rect.Width, rect.Height))
                        {
                            editBox.DrawToBitmap(bitmap, rect);
                            graphics.DrawImage(bitmap, bounds, rect, GraphicsUnit.Pixel);
                        }
                    }
                }
                // The border is painted whether or not the cell is being edited.
                PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle);
                _reenterPaint = false;
            }
        }

        public override void PositionEditingControl(bool setLocation, bool setSize, Rectangle cellBounds, Rectangle cellClip, DataGridViewCellStyle cellStyle, bool singleVerticalBorderAdded, bool singleHorizontalBorderAdded, bool isFirstDisplayedColumn, bool isFirstDisplayedRow)
        {
            Rectangle position = PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow);
            BEditBox editBox = this.DataGridView.EditingControl as BEditBox;
            if (EditingControlCore == null)
            {
                EditingControlCore = editBox;
            }
            if (editBox != null)
            {
                // Uses the same insets and alignment as painting, so the text does not jump when
                // editing starts.
                position = GetAdjustedBounds(EditingControlCore, position, cellStyle);
                editBox.Location = position.Location;
                editBox.Size = position.Size;
            }
        }

        public override Rectangle PositionEditingPanel(Rectangle cellBounds, Rectangle cellClip, DataGridViewCellStyle cellStyle, bool singleVerticalBorderAdded, bool singleHorizontalBorderAdded, bool isFirstDisplayedColumn, bool isFirstDisplayedRow)
        {
            Rectangle rectangle = base.PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow);
            return rectangle;
        }

        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
        {
            BDataGridViewEditBoxColumn c = OwningColumn as BDataGridViewEditBoxColumn;
            if (c != null)
            {
                object result = null;
                string stringValue = formattedValue.AsString();
                // A null formatted value yields null without touching the parsing control.
                if (formattedValue != null)
                {
                    Initialize(c.ParsingControl);
                    if (this.ValueType.IsDoubleType())
                    {
                        // Numeric cells parse the text into an object; text cells only normalise
                        // it through ValueFormat.
                        result = c.ParsingControl.ValueParseObject(stringValue);
                    }
                    else
                    {
                        result = c.ParsingControl.ValueFormat(stringValue);
                    }
                }
                return result;
            }
            return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
        }

        protected override bool SetValue(int rowIndex, object value)
        {
            // Numbers arrive in display units and are converted back before storing.
            if ((rowIndex > -1) && value.IsDouble())
            {
                double val = value.AsDouble();
                value = Extension.UnitsBridge.FromDisplay(val, UnitType);
            }

            // Mimic the core framework by checking to see if this is a value that the editing control can care about.
            object oldValue = GetValue(rowIndex);
            // With an editor attached to a numeric cell, the current value is parsed by the editor
            // and compared with the new one; if equal, the store is skipped and true returned. The
            // GetValue call also refreshes EditBoxItemCore, which the wrapping step below depends
            // on.
            bool setValue = true;
            if (oldValue != null && EditingControlCore != null && ValueType.IsDoubleType())
            {
                oldValue = EditingControlCore.ValueParseObject(oldValue);
                setValue = (!object.Equals(value, oldValue));
            }

            if (EditBoxItemCore != null)
            {
                // If the existing value was an item, the new value is wrapped again, so the cell
                // keeps holding an IBEditBoxItem.
                value = new BEditBoxItem(value);
            }

            bool result = setValue ? base.SetValue(rowIndex, value) : true;
            return result;
        }

        /// <summary>
        /// Stores directly, with no unit conversion, comparison or wrapping.
        /// </summary>
        protected virtual bool SetValueBase(int rowIndex, object value)
        {
            bool result = base.SetValue(rowIndex, value);
            return result;
        }

        public override bool KeyEntersEditMode(KeyEventArgs e)
        {
                // Letters, digits, keypad keys up to Divide, OEM punctuation from semicolon to
                // backslash, and unshifted Space start editing when neither Alt nor Control is
                // held. F1 to F24 are excluded because their codes cast to letters, for example
                // F1's code 112 becomes 'p'. Any other key falls back to the base rules.
                bool result =  
                      (((Char.IsLetterOrDigit((Char)e.KeyCode) && ((e.KeyCode < Keys.F1) || (e.KeyCode > Keys.F24))) ||
                          ((e.KeyCode >= Keys.NumPad0) && (e.KeyCode <= Keys.Divide)) ||
                          ((e.KeyCode >= Keys.OemSemicolon) && (e.KeyCode <= Keys.OemBackslash)) ||
                            ((e.KeyCode == Keys.Space) && !e.Shift))
                        && !e.Alt && !e.Control) || base.KeyEntersEditMode(e);

                return result;
        }


        protected virtual void OnEditBoxItemErrorTextChanged(object sender, EventArgs e)
        {
            if (EditingControlCore != null)
            {
                // A null item clears the editor's error text.
                string text = EditBoxItemCore == null ? null : EditBoxItemCore.ErrorText;
                EditingControlCore.SetErrorText(text);
            }
        }

        public virtual UserValidation UserValidation
        {
            get
            {
                // Never returns null; BEmpty.UserValidation stands in when nothing was set.
                return (_ParsingUserValidation == null ? BEmpty.UserValidation : _ParsingUserValidation);
            }
            set
            {
                _ParsingUserValidation = value;
            }
        }

        protected virtual BEditBox EditingControlCore
        {
            get
            {
                return _EditingControlCore;
            }
            set
            {
                _EditingControlCore = value;
                if (value != null)
                {
                    BDataGridViewEditBoxEditingControl<object>.Initialize(value);
                }
            }
        }

        public override Type EditType
        {
            get
            {
                // Computed once per UnitType and cached; any unmatched unit falls back to the
                // IBText editor.
                if (_EditType == null)
                {
                    if (UnitType == typeof(IBAngle))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBAngle>);
                    }
                    else if (UnitType == typeof(IBLength))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBLength>);
                    }
                    else if (UnitType == typeof(IBStation))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBStation>);
                    }
                    else if (UnitType == typeof(IBNumber))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBNumber>);
                    }
                    else if (UnitType == typeof(IBPercent))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBPercent>);
                    }
                    else if (UnitType == typeof(IBSlope))
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBPercent>);
                    }
                    else
                    {
                        _EditType = typeof(BDataGridViewEditBoxEditingControl<IBText>);
                    }
                }
                return _EditType;
            }
        }

        [TypeConverter(typeof(ExpandableObjectConverter))]
        public virtual DisplayDefinition UnitsDefinition
        {
            get
            {
                // Fetched lazily from the extension, and stays null while there is none.
                if ((_UnitsDefinition == null) && (Extension != null))
                {
                    _UnitsDefinition = Extension.UnitsBridge.GetDisplayDefinition(UnitType);
                }
                return _UnitsDefinition;
            }
            set
            {
                if (_UnitsDefinition == null || !_UnitsDefinition.Equals(value))
                {
                    _UnitsDefinition = value;
                }
            }
        }

        public virtual BUnitType UnitType
        {
            get { return _UnitType; }
            set
            {
                // Changing the unit invalidates the cached editor type.
                if (_UnitType != value)
                {
                    _UnitType = value;
                    _EditType = null;
                }
            }
        }

        public override Type FormattedValueType
        {
            get
            {
                // Formatted values are always strings, which GetFormattedValue and
                // ParseFormattedValue produce and consume.
                return typeof(string);
            }
        }

        public virtual object ValueBase
        {
            get
            {
                object result = GetValueBase(RowIndex);
                // Doubles come back via AsDouble without unit conversion; anything else is
                // returned as stored.
                if (RowIndex > -1 && result.IsDouble())
                {
                    double val = result.AsDouble();
                    return val;
                }
                else
                {
                    return result;
                }
            }
            set
            {
                SetValueBase(RowIndex, value);
            }
        }

        public override Type ValueType
        {
            get
            {
                // IBText maps to string and every other unit to double; this drives the
                // IsDoubleType checks throughout.
                return (UnitType == typeof(IBText)) ? typeof(String) : typeof(Double);
            }
        }

        protected virtual IBEditBoxItem EditBoxItemCore
        {
            get { return _EditBoxItem; }
            set
            {
                // The handler moves from the old item to the new one, so only the current item
                // updates the editor, and reassigning the same item never subscribes twice.
                if (!ReferenceEquals(_EditBoxItem, value))
                {
                    if (_EditBoxItem != null)
                    {
                        _EditBoxItem.ErrorTextChanged -= OnEditBoxItemErrorTextChanged;
                    }
                    _EditBoxItem = value;
                    if (_EditBoxItem != null)
                    {
                        _EditBoxItem.ErrorTextChanged += OnEditBoxItemErrorTextChanged;
                    }
                }
            }
        }
    }
}
