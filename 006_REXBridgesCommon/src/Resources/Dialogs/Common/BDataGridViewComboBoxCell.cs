/*
 * Keeps a unit-aware value in a grid cell: a double for numeric unit types or a string for text,
 * and shows it through BComboBox controls. Formatting and parsing configure the owning column's
 * ParsingControl with this cell's settings and call it. Painting renders the column's hidden
 * PaintingControl into a bitmap. Editing captures the grid's editing control in EditingControlCore
 * and writes the value back in DetachEditingControl. GetValue and SetValue convert doubles between
 * display and stored units through Extension.UnitsBridge, and unpack IBComboBoxItem values into
 * DataSource, SelectedIndex and UserValidation, which Initialize later pushes into whichever combo
 * box it configures.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Common
{
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using DisplayDefinition = REX.Common.REXDFM.DisplayDefinition;

/// <summary>
/// Represents a <see cref="DataGridViewComboBoxCell" /> whose display and editing behavior is
/// applied, pursuant to rules already in place for number, length, slope, direction and angles.
/// </summary>
public class BDataGridViewComboBoxCell : BDataGridViewCell
{
    /// <summary>
    /// Items offered in the drop-down; Initialize copies them into a combo box only when this is a
    /// non-empty IList.
    /// </summary>
    private object _dataSource = null;
    /// <summary>
    /// -1 means no selection; GetValue overwrites it from an IBComboBoxItem value.
    /// </summary>
    private int _selectedIndex = -1;
    /// <summary>
    /// Item unpacked from the stored value by GetValue; its ErrorTextChanged event is wired through
    /// the ComboBoxItemCore setter.
    /// </summary>
    private IBComboBoxItem _comboBoxItemCore = null;
    private UserValidation _userValidation = null;
    /// <summary>
    /// Non-null only during an edit session; OnPaint uses it to tell editing from display, and
    /// SetValue compares old and new values only while it is set.
    /// </summary>
    private BComboBox _editingControlCore = null;
    private BUnitType _unitType = BUnitType.Length;
    private DisplayDefinition _unitsDefinition = null;
    /// <summary>
    /// Lazily chosen by EditType and set back to null whenever UnitType changes.
    /// </summary>
    private Type _editType = null;
    private ComboBoxStyle _comboBoxStyle = ComboBoxStyle.DropDown;

    /// <summary>
    /// Initializes a new instance of the <see cref="BDataGridViewComboBoxCell"/> class.
    /// </summary>
    public BDataGridViewComboBoxCell()
        : base()
    {
    }

    #region >--------------------------- Static Methods ---------------------------<

    /// <summary>
    /// Vertical placement only happens when the cell is more than 4 px taller than the control.
    /// Example: bounds height 30, control height 20, so 26 &gt; 20, Y += 2 and Height becomes 27; a
    /// middle alignment then adds (27 - 20) / 2 = 3, for 5 px in all. Top alignments keep only the
    /// 2 px shift. Horizontally the bounds always lose 3 px on each side.
    /// </summary>
    protected static Rectangle GetAdjustedBounds(Control control, Rectangle bounds, DataGridViewCellStyle cellStyle)
    {
        if (bounds.Height - 4 > control.Height)
        {
            bounds.Y += 2;
            bounds.Height -= 3;
            switch (cellStyle.Alignment)
            {
                case DataGridViewContentAlignment.BottomLeft:
                case DataGridViewContentAlignment.BottomCenter:
                case DataGridViewContentAlignment.BottomRight:
                    {
                        bounds.Y += bounds.Height - control.Height;
                        break;
                    }
                case DataGridViewContentAlignment.MiddleLeft:
                case DataGridViewContentAlignment.MiddleCenter:
                case DataGridViewContentAlignment.MiddleRight:
                    {
                        bounds.Y += (bounds.Height - control.Height) / 2;
                        break;
                    }
                default:
                    {
                        break;
                    }
            }
        }
        bounds.X += 3;
        bounds.Width -= 6;
        return bounds;
    }

    /// <summary>
    /// Uses the selection colors only when the Selected flag is present in cellState. Returns the
    /// chosen background so the caller can fill the cell with the same color as the control.
    /// </summary>
    protected static Color Initialize(BComboBox comboBox, DataGridViewCellStyle cellStyle, DataGridViewElementStates cellState, RightToLeft rightToLeft)
    {
        bool selected = ((cellState & DataGridViewElementStates.Selected) != 0);
        comboBox.Font = cellStyle.Font;
        comboBox.RightToLeft = rightToLeft;
        Color background = cellStyle.BackColor;
        Color foreground = cellStyle.ForeColor;
        if (selected)
        {
            background = cellStyle.SelectionBackColor;
            foreground = cellStyle.SelectionForeColor;
        }
        comboBox.BackColor = background;
        comboBox.ForeColor = foreground;
        return background;
    }

    #endregion

    #region >--------------------------- Clone ---------------------------<

    /// <summary>
    /// Represents the BDataGridViewComboBoxCell Clone
    /// </summary>
    public override object Clone()
    {
        // The editing control and the unpacked combo box item are not copied, so the clone starts
        // outside any edit session with no ErrorTextChanged subscription.
        BDataGridViewComboBoxCell dataGridViewComboBoxCell = new BDataGridViewComboBoxCell();

        dataGridViewComboBoxCell._unitType = this._unitType;
        dataGridViewComboBoxCell.ContextMenuStrip = this.ContextMenuStrip;
        dataGridViewComboBoxCell.ErrorText = this.ErrorText;
        // Extension is copied only when this cell has an extension parent object.
        if (((IBExtensionChildObject)this).ExtensionParentObject != null)
        {
            dataGridViewComboBoxCell.Extension = this.Extension;
        }
        dataGridViewComboBoxCell.Tag = this.Tag;
        dataGridViewComboBoxCell.Value = this.Value;

        // Goes through the getter, so a definition that has not been loaded yet may be fetched
        // from the extension at this point.
        dataGridViewComboBoxCell.UnitsDefinition = this.UnitsDefinition;
        dataGridViewComboBoxCell._comboBoxStyle = this.ComboBoxStyle;
        dataGridViewComboBoxCell._dataSource = this.DataSource;
        dataGridViewComboBoxCell._selectedIndex = this.SelectedIndex;
        dataGridViewComboBoxCell._userValidation = this.UserValidation;
        return dataGridViewComboBoxCell;
    }

    #endregion

    #region >--------------------------- Members ---------------------------<

    /// <summary>
    /// When the control reports a change, the edit is validated and written back, as CorrectValue2
    /// for double cells and as CorrectText for text cells. The cell's validation, error text, data
    /// source and correct values are then cleared from the control, so none of this cell's state
    /// stays on it.
    /// </summary>
    public override void DetachEditingControl()
    {
        if (this.EditingControlCore != null)
        {
            BComboBox comboBox = this.EditingControlCore;
            IDataGridViewEditingControl editingControl = comboBox as IDataGridViewEditingControl;
            // Cleared before SetValue, so SetValue skips its unchanged-value comparison and always
            // stores the edited value.
            this.EditingControlCore = null;
            if (editingControl.EditingControlValueChanged)
            {
                comboBox.ValidateControl2(true);
                object val = (BEx.IsDoubleType(this.ValueType)) ? comboBox.CorrectValue2 : (object)comboBox.CorrectText;
                this.SetValue(this.RowIndex, val);
            }
            comboBox.SetUserValidation(null);
            comboBox.SetErrorText(null);
            comboBox.DataSource = null;
            comboBox.ClearCorrectValues();
            editingControl.EditingControlFormattedValue = null;
        }
        base.DetachEditingControl();
    }

    /// <summary>
    /// For a data row, the column's ParsingControl is reconfigured with this cell's unit type,
    /// definition, style and list before formatting. A null value, or a column that is not a
    /// BDataGridViewComboBoxColumn, yields null. Row -1 defers to the base.
    /// </summary>
    protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
    {
        object formattedValue = null;
        if (rowIndex > -1)
        {
            BDataGridViewComboBoxColumn column = this.OwningColumn as BDataGridViewComboBoxColumn;
            if (column != null && value != null)
            {
                this.Initialize(column.ParsingControl);
                if (BEx.IsDoubleType(this.ValueType))
                {
                    double dbl = BEx.AsDouble(value);
                    formattedValue = column.ParsingControl.ValueFormat(dbl);
                }
                else
                {
                    string text = BEx.AsString(value);
                    formattedValue = column.ParsingControl.ValueFormat(text);
                }
            }
        }
        else
        {
            formattedValue = base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
        }
        return formattedValue;
    }

    /// <summary>
    /// This getter has side effects. When the stored object is an IBComboBoxItem, it is refreshed
    /// and its list, index and validation are copied onto the cell. The result is the list entry at
    /// SelectedIndex when the index is in range; otherwise it is the item's Value. Example: list
    /// {"a","b","c"} with index 1 gives "b", and index 3 gives Value.
    /// </summary>
    protected override object GetValue(int rowIndex)
    {
        object val = (rowIndex > -1) ? base.GetValue(rowIndex) : null;
        IBComboBoxItem changes = val as IBComboBoxItem;
        if (changes != null)
        {
            changes.Refresh();
            int selectedIndex = changes.SelectedIndex;
            object dataSource = changes.DataSource;
            val = changes.Value;

            // IListSource is accepted as well as IList, through GetList.
            IList list = dataSource as IList;
            if (list == null)
            {
                IListSource listSource = dataSource as IListSource;
                if (listSource != null)
                {
                    list = listSource.GetList();
                }
            }
            if (list != null && list.Count > 0 && selectedIndex > -1 && selectedIndex < list.Count)
            {
                val = list[selectedIndex];
            }

            this.DataSource = dataSource;
            this.SelectedIndex = selectedIndex;
            this.UserValidation = changes.UserValidation;
        }
        // Assigned even when the value is not an item, so a plain value drops the previous item's
        // ErrorTextChanged handler.
        this.ComboBoxItemCore = changes;
        // Double values are returned in display units; Extension must be set for this conversion.
        if (rowIndex > -1 && BEx.IsDouble(val))
        {
            double num = BEx.AsDouble(val);
            val = this.Extension.UnitsBridge.AsDisplay(num, this.UnitType);
        }
        return val;
    }

    /// <summary>
    /// Returns the raw stored object, without item unpacking or unit conversion.
    /// </summary>
    protected virtual object GetValueBase(int rowIndex)
    {
        object val = base.GetValue(rowIndex);
        return val;
    }

    /// <summary>
    /// Shared by painting, parsing and editing. The units definition is assigned only when it
    /// differs from the control's. The data source is copied into a new List&lt;object&gt;, so the
    /// control never holds the cell's own list. An empty list or a non-IList source leaves the
    /// control's current DataSource and selection as they were.
    /// </summary>
    protected virtual void Initialize(BComboBox comboBox)
    {
        comboBox.UnitType = this.UnitType;
        if (comboBox.UnitsDefinition == null || !comboBox.UnitsDefinition.Equals(this.UnitsDefinition))
        {
            comboBox.UnitsDefinition = this.UnitsDefinition;
        }
        comboBox.UpdateDFM(false);
        comboBox.DropDownStyle = this.ComboBoxStyle;
        IList list = this.DataSource as IList;
        if (list != null && list.Count > 0)
        {
            comboBox.DataSource = new System.Collections.Generic.List<object>(BEx.AsEnumerable<object>(list));
            comboBox.SelectedIndex = this.SelectedIndex;
        }
    }

    /// <summary>
    /// Runs only for data rows. Colors are applied with Displayed | Visible and no Selected flag,
    /// so the editor always uses the normal cell colors. UserValidation is registered with the DFM
    /// only when an extension exists. A non-string initial value gives null text.
    /// </summary>
    public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
    {
        base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
        if (rowIndex > -1)
        {
            BComboBox comboBox = this.DataGridView.EditingControl as BComboBox;
            if (this.EditingControlCore == null)
            {
                this.EditingControlCore = comboBox;
            }
            if (comboBox != null)
            {
                BDataGridViewComboBoxCell.Initialize(comboBox, dataGridViewCellStyle, DataGridViewElementStates.Displayed | DataGridViewElementStates.Visible, this.DataGridView.RightToLeft);
                this.Initialize(comboBox);
                if (this.Extension != null)
                {
                    this.Extension.DFM.SetUserValidFunction((IUnitObject)comboBox, this.UserValidation);
                }
                comboBox.Reset();
                string text = initialFormattedValue as string;
                ((IBDataGridViewUnitObjectEditingControl)comboBox).EditingControlFormattedValue = text;
                // Matches the panel behind the combo box to its background.
                this.DataGridView.EditingPanel.BackColor = comboBox.BackColor;
            }
        }
    }

    /// <summary>
    /// The column's Painting flag blocks nested OnPaint calls for any cell of the column while the
    /// shared PaintingControl is in use; a blocked call paints nothing.
    /// </summary>
    protected override void OnPaint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
    {
        BDataGridViewComboBoxColumn column = this.OwningColumn as BDataGridViewComboBoxColumn;
        if (column != null && column.Painting == false)
        {
            column.Painting = true;
            Point currentCellAddress = this.DataGridView.CurrentCellAddress;
            // A cell counts as being edited only if it is the current cell and holds an editing
            // control. In that case only the background and border are painted, not the combo box
            // image.
            bool selected = (currentCellAddress.Y == rowIndex && currentCellAddress.X == this.ColumnIndex);
            bool editing = selected && this.EditingControlCore != null;
            BComboBox control = column.PaintingControl;
            control.Parent = this.OwningColumn.DataGridView;
            // Gives the control a parent but places it above the visible area; for a control 21 px
            // high, Y is -121.
            control.Location = new Point(0, (-control.Height - 100));
            Color background = BDataGridViewComboBoxCell.Initialize(control, cellStyle, cellState, column.DataGridView.RightToLeft);
            this.Initialize(control);

            Rectangle borderBounds = cellBounds;
            Rectangle borderWidths = this.BorderWidths(advancedBorderStyle);
            // Moves the fill area past the left and top border widths returned by BorderWidths.
            borderBounds.Offset(borderWidths.Left, borderWidths.Top);
            borderBounds.Width -= (borderWidths.Width - borderWidths.Left);
            borderBounds.Height -= (borderWidths.Height - borderWidths.Top);
            using (Brush bkBrush = new SolidBrush(background))
            {
                graphics.FillRectangle(bkBrush, borderBounds);
            }

            if (!editing)
            {
                if (cellStyle.Padding != Padding.Empty)
                {
                    // In right-to-left layout, the right padding becomes the horizontal offset.
                    if (this.DataGridView.RightToLeft == RightToLeft.Yes)
                    {
                        borderBounds.Offset(cellStyle.Padding.Right, cellStyle.Padding.Top);
                    }
                    else
                    {
                        borderBounds.Offset(cellStyle.Padding.Left, cellStyle.Padding.Top);
                    }
                    borderBounds.Width -= cellStyle.Padding.Horizontal;
                    borderBounds.Height -= cellStyle.Padding.Vertical;
                }

                string str = formattedValue as string;
                // Text is set only when it is non-empty, so an empty value shows the control in
                // its reset state.
                control.Reset();
                if (!string.IsNullOrEmpty(str))
                {
                    control.Text = str;
                }
                control.BackColor = background;
                borderBounds = new Rectangle(borderBounds.Left, borderBounds.Top, borderBounds.Width, borderBounds.Height);
                control.Width = borderBounds.Width;
                // The item height follows the padded content height, clamped to at least 1.
                control.ItemHeight = Math.Max(1, this.GetItemHeightCore(borderBounds.Height));

                Rectangle bounds = new Rectangle(0, 0, borderBounds.Width, borderBounds.Height);
                // Skipped for zero or negative sizes, since a Bitmap cannot be created with them.
                if (bounds.Height > 0 && bounds.Width > 0)
                {
                    using (Bitmap drawingBitmap = new Bitmap(bounds.Width, bounds.Height))
                    {
                        // The control is drawn at the bitmap origin, then copied into the padded
                        // cell area on the grid's graphics.
                        control.DrawToBitmap(drawingBitmap, bounds);
                        graphics.DrawImage(drawingBitmap, borderBounds, bounds, GraphicsUnit.Pixel);
                    }
                }
            }

            // The border is drawn last, over the image, and the Painting flag is then released.
            this.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle);
            column.Painting = false;
        }
    }

    /// <summary>
    /// Only width and item height are set from the panel bounds; the control's location is left as
    /// is. The editing control is also captured here if InitializeEditingControl has not done so
    /// yet.
    /// </summary>
    public override void PositionEditingControl(bool setLocation, bool setSize, Rectangle cellBounds, Rectangle cellClip, DataGridViewCellStyle cellStyle, bool singleVerticalBorderAdded, bool singleHorizontalBorderAdded, bool isFirstDisplayedColumn, bool isFirstDisplayedRow)
    {
        Rectangle editPanelBounds = this.PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow);
        BComboBox comboBox = this.DataGridView.EditingControl as BComboBox;
        if (this.EditingControlCore == null)
        {
            this.EditingControlCore = comboBox;
        }
        if (comboBox != null)
        {
            comboBox.ItemHeight = Math.Max(1, this.GetItemHeightCore(editPanelBounds.Height));
            comboBox.Width = editPanelBounds.Width;
        }
    }

    public override Rectangle PositionEditingPanel(Rectangle cellBounds, Rectangle cellClip, DataGridViewCellStyle cellStyle, bool singleVerticalBorderAdded, bool singleHorizontalBorderAdded, bool isFirstDisplayedColumn, bool isFirstDisplayedRow)
    {
        Rectangle result = base.PositionEditingPanel(cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow);
        return result;
    }

    /// <summary>
    /// A null formatted value parses to null. Double cells parse through ValueParseObject; text
    /// cells are passed through ValueFormat, so the stored text is in formatted form. Without a
    /// BDataGridViewComboBoxColumn owner, the base parses.
    /// </summary>
    public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
    {
        BDataGridViewComboBoxColumn column = this.OwningColumn as BDataGridViewComboBoxColumn;
        if (column != null)
        {
            object val = null;
            string text = BEx.AsString(formattedValue);
            if (formattedValue != null)
            {
                this.Initialize(column.ParsingControl);
                if (BEx.IsDoubleType(this.ValueType))
                {
                    val = column.ParsingControl.ValueParseObject(text);
                }
                else
                {
                    val = column.ParsingControl.ValueFormat(text);
                }
            }
            return val;
        }
        return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
    }

    /// <summary>
    /// Doubles arrive in display units and are stored after FromDisplay.
    /// </summary>
    protected override bool SetValue(int rowIndex, object value)
    {
        if (rowIndex > -1 && BEx.IsDouble(value))
        {
            double num = BEx.AsDouble(value);
            value = this.Extension.UnitsBridge.FromDisplay(num, this.UnitType);
        }
        // GetValue also refreshes ComboBoxItemCore from the stored object, and the wrapping check
        // below depends on that.
        object current = this.GetValue(rowIndex);
        bool changed = true;
        // The comparison only happens while editing a double cell; in every other case the value
        // is written.
        if (current != null && this.EditingControlCore != null && BEx.IsDoubleType(this.ValueType))
        {
            current = this.EditingControlCore.ValueParseObject(current);
            changed = !object.Equals(value, current);
        }
        if (this.ComboBoxItemCore != null)
        {
            // While an item backs the cell, the new value is wrapped in a new BComboBoxItem, so
            // the stored object stays an item.
            value = new BComboBoxItem(value);
        }
        // An unchanged value skips the base write but still reports success.
        return changed ? base.SetValue(rowIndex, value) : true;
    }

    /// <summary>
    /// Stores the value as given, with no unit conversion, item wrapping or comparison.
    /// </summary>
    protected virtual bool SetValueBase(int rowIndex, object value)
    {
        bool result = base.SetValue(rowIndex, value);
        return result;
    }

    #endregion

    #region >--------------------------- Misc Protected ---------------------------<

    /// <summary>
    /// Letters and digits start editing, except F1 to F24: casting Keys.F1 (112) to char gives 'p',
    /// a letter. Numpad keys up to Divide, OEM keys, Space without Shift, F4 and Alt+Up/Down also
    /// start editing. Any of these is rejected while Control is held, or while Alt is held with a
    /// key other than Up or Down. Anything else is left to the base.
    /// </summary>
    public override bool KeyEntersEditMode(KeyEventArgs e)
    {
        return (((char.IsLetterOrDigit((char)e.KeyCode) && ((e.KeyCode < Keys.F1) || (e.KeyCode > Keys.F24))) || ((e.KeyCode >= Keys.NumPad0) && (e.KeyCode <= Keys.Divide)) || ((e.KeyCode >= Keys.Oem1) && (e.KeyCode <= Keys.Oem102)) || ((e.KeyCode == Keys.Space) && !e.Shift) || (e.KeyCode == Keys.F4) || (((e.KeyCode == Keys.Down) || (e.KeyCode == Keys.Up)) && e.Alt)) && ((!e.Alt || (e.KeyCode == Keys.Down) || (e.KeyCode == Keys.Up)) && !e.Control)) || base.KeyEntersEditMode(e);
    }

    #endregion

    #region >--------------------------- Virtual Protected ---------------------------<

    /// <summary>
    /// Subtracts two fixed frame borders from the content height; for example 24 - 2 * 3 = 18. The
    /// result can drop below 1, so callers clamp it.
    /// </summary>
    protected virtual int GetItemHeightCore(int contentHeight)
    {
        int num = contentHeight - (SystemInformation.FixedFrameBorderSize.Height * 2);
        return num;
    }

    /// <summary>
    /// Copies the backing item's error text onto the active editor; it does nothing when no edit is
    /// in progress.
    /// </summary>
    protected virtual void OnComboBoxItemErrorTextChanged(object sender, System.EventArgs e)
    {
        if (this.EditingControlCore != null)
        {
            string errorText = (this.ComboBoxItemCore != null) ? this.ComboBoxItemCore.ErrorText : null;
            this.EditingControlCore.SetErrorText(errorText);
        }
    }

    #endregion

    #region >--------------------------- Misc Public ---------------------------<

    /// <summary>
    /// Gets or sets the data source of this instance.
    /// </summary>
    public virtual object DataSource
    {
        get
        {
            return this._dataSource;
        }
        set
        {
            this._dataSource = value;
        }
    }

    /// <summary>
    /// Gets or sets the selected index of this instance.
    /// </summary>
    public virtual int SelectedIndex
    {
        get
        {
            return this._selectedIndex;
        }
        set
        {
            this._selectedIndex = value;
        }
    }

    /// <summary>
    /// Gets or sets the UserValidation object. This object will be injected in the <seealso cref="BComboBox"/>
    /// during its initialization.
    /// </summary>
    public virtual UserValidation UserValidation
    {
        get
        {
            // Never returns null: an unset value yields BEmpty.UserValidation.
            return (this._userValidation == null) ? BEmpty.UserValidation : this._userValidation;
        }
        set
        {
            this._userValidation = value;
        }
    }

    #endregion

    #region >--------------------------- Misc Protected ---------------------------<

    /// <summary>
    /// Gets or sets the combo box item that backs the value of the <see cref="BDataGridViewComboBoxCell"/>.
    /// </summary>
    protected virtual IBComboBoxItem ComboBoxItemCore
    {
        get
        {
            return this._comboBoxItemCore;
        }
        set
        {
            // The reference check keeps the handler from being attached twice to the same item.
            if (object.ReferenceEquals(this._comboBoxItemCore, value) == false)
            {
                if (this._comboBoxItemCore != null)
                {
                    this._comboBoxItemCore.ErrorTextChanged -= this.OnComboBoxItemErrorTextChanged;
                }
                this._comboBoxItemCore = value;
                if (this._comboBoxItemCore != null)
                {
                    this._comboBoxItemCore.ErrorTextChanged += this.OnComboBoxItemErrorTextChanged;
                }
            }
        }
    }

    /// <summary>
    /// Gets or sets the combo box hosted as editing control of the <see cref="BDataGridViewComboBoxCell" />.
    /// </summary>
    protected virtual BComboBox EditingControlCore
    {
        get
        {
            return this._editingControlCore;
        }
        // Every non-null assignment runs the editing-control initializer on the control again.
        set
        {
            this._editingControlCore = value;
            if (value != null)
            {
                BDataGridViewComboBoxEditingControl<object>.Initialize(value);
            }
        }
    }

    #endregion

    #region >--------------------------- Misc Public ---------------------------<

    /// <summary>
    /// Gets the type of the hosted editing control.
    /// </summary>
    public override Type EditType
    {
        // The editor type is picked from the unit's interface type and cached until UnitType
        // changes. IBSlope also uses the IBPercent editor, and any unlisted type falls back to
        // IBText.
        get
        {
            if (this._editType == null)
            {
                if (((BType<IBUnit>)this.UnitType).Type == typeof(IBAngle))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBAngle>);
                }
                else if (((BType<IBUnit>)this.UnitType).Type == typeof(IBLength))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBLength>);
                }
                else if (((BType<IBUnit>)this.UnitType).Type == typeof(IBStation))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBStation>);
                }
                else if (((BType<IBUnit>)this.UnitType).Type == typeof(IBNumber))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBNumber>);
                }
                else if (((BType<IBUnit>)this.UnitType).Type == typeof(IBPercent))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBPercent>);
                }
                else if (((BType<IBUnit>)this.UnitType).Type == typeof(IBSlope))
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBPercent>);
                }
                else
                {
                    this._editType = typeof(BDataGridViewComboBoxEditingControl<IBText>);
                }
            }
            return this._editType;
        }
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public virtual DisplayDefinition UnitsDefinition
    {
        // Loaded lazily from UnitsBridge for the current UnitType, and stays null until an
        // extension is present.
        get
        {
            if (this._unitsDefinition == null && this.Extension != null)
            {
                this._unitsDefinition = this.Extension.UnitsBridge.GetDisplayDefinition(this.UnitType);
            }
            return this._unitsDefinition;
        }
        set
        {
            // Assignment is skipped when the value equals the current definition.
            if (this._unitsDefinition == null || !this._unitsDefinition.Equals(value))
            {
                this._unitsDefinition = value;
            }
        }
    }

    public virtual BUnitType UnitType
    {
        get
        {
            return this._unitType;
        }
        set
        {
            // The comparison goes through the BType<IBUnit> conversion. A real change drops the
            // cached EditType so it is chosen again.
            if ((BType<IBUnit>)this._unitType != (object)value)
            {
                this._unitType = value;
                this._editType = null;
            }
        }
    }

    public override Type FormattedValueType
    {
        get
        {
            return typeof(string);
        }
    }

    /// <summary>
    /// Gets or sets the underlying value of the cell, mainly for allowing direct interaction
    /// with this value in both internal (extension) code, or by the user in code.
    /// </summary>
    public virtual object ValueBase
    {
        // Reads the raw stored value, without item unpacking or display conversion.
        get
        {
            object val = this.GetValueBase(this.RowIndex);
            if (this.RowIndex > -1 && BEx.IsDouble(val))
            {
                double num = BEx.AsDouble(val);
                return num;
            }
            return val;
        }
        set
        {
            this.SetValueBase(this.RowIndex, value);
        }
    }

    public override Type ValueType
    {
        get
        {
            // Only IBText units use string; every other unit type is a double. The formatting,
            // parsing and editing branches above follow this choice.
            if (((BType<IBUnit>)this.UnitType).Type == typeof(IBText))
            {
                return typeof(string);
            }
            return typeof(double);
        }
    }

    public virtual ComboBoxStyle ComboBoxStyle
    {
        get
        {
            return this._comboBoxStyle;
        }
        set
        {
            this._comboBoxStyle = value;
        }
    }

    #endregion
}
}
