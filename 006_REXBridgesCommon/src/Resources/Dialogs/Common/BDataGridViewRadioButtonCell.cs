#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

#endregion

namespace REX.Bridges.Common.Resources.Dialogs.Common {
    #region BDataGridViewRadioButtonCell class

    /// <summary>
    /// Cell with a bool value in a BDataGridViewRadioButtonColumn. Hover, press and checked are
    /// kept as RadioButtonStates bits, and any change of them invalidates the cell. The column
    /// holds the single checked row index.
    /// </summary>
    public class BDataGridViewRadioButtonCell : BDataGridViewCell, IBDataGridViewCell, IDataGridViewEditingCell {

        #region Type declarations

        /// <summary>
        /// A <see cref="RadioButtonStates"/> represents the state of a cell in a
        /// <see cref="BDataGridViewRadioButtonColumn"/>. 
        /// The states are combined as flags. To clear a cell state just use AND with its complement i.e. 
        /// (My state) &amp;= ~RadioButtonStates.Hot to set a «hot» cell to normal, the default, state.
        /// </summary>
        [FlagsAttribute]
        protected enum RadioButtonStates {

            /// <summary>
            /// The normal radio button «off» state.
            /// </summary>
            Normal = 0,

            /// <summary>
            /// A flag that indicates that the mouse is hovering over the cell.
            /// </summary>
            Hot = 1,

            /// <summary>
            /// A flag that indicates that the cell is pressed.
            /// </summary>
            Pressed = 2,

            /// <summary>
            /// A flag that indicates that the cell is disabled.
            /// </summary>
            Disabled = 3,

            /// <summary>
            /// A flag that indicates that the cell is checked.
            /// </summary>
            Checked = 4
        }

        #endregion Type declarations

        #region Fields

        private RadioButtonStates _RadioButtonState;
        private bool _EditingCellValueChanged;
        private VisualStyleElement _VisualStyleElementCore;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Starts as false rather than null, so the bool checks in Checked and SetValue see a bool.
        /// </summary>
        public BDataGridViewRadioButtonCell() {
            Value = false;
        }

        static BDataGridViewRadioButtonCell() {
        }

        #endregion Constructors

        #region Methods

        #region IDataGridViewEditingCell members

        public object GetEditingCellFormattedValue(DataGridViewDataErrorContexts context) {
            return Value;
        }

        #endregion IDataGridViewEditingCell members

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, System.ComponentModel.TypeConverter valueTypeConverter, System.ComponentModel.TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context) {
            return value;
        }

        /// <summary>
        /// Gets a row-specific value based on the value of the data 
        /// member model property, which is the <see cref="Value"/> property of the current <see cref="BDataGridViewRadioButtonCell"/>.
        /// </summary>
        /// <param name="rowIndex">The index of the row on the owning grid view control's model whose value is to be got.</param>
        protected override object GetValue(int rowIndex) {
            // Row index -1 (a shared row or the template) reads as false without asking the base.
            if (rowIndex > -1) {
                return base.GetValue(rowIndex);
            }
            return false;
        }

        /// <summary>
        /// No editing control is used; the cell changes in place through the mouse and Space.
        /// </summary>
        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle) {
        }

        /// <param name="rowIndex">The row index of the current <see cref="DataGridViewCell"/>.</param>
        /// <param name="throughMouseClick">A value that indicates whether the user checked the cell by clicking it using the mouse.</param>
        protected override void OnEnter(int rowIndex, bool throughMouseClick) {
            base.OnEnter(rowIndex, throughMouseClick);
            RadioButtonState |= RadioButtonStates.Hot;
        }

        /// <param name="rowIndex">The row index of the current <see cref="DataGridViewCell"/>.</param>
        /// <param name="throughMouseClick">A value that indicates whether the user checked the cell by clicking it using the mouse.</param>
        protected override void OnLeave(int rowIndex, bool throughMouseClick) {
            base.OnLeave(rowIndex, throughMouseClick);
            RadioButtonState &= ~RadioButtonStates.Hot;
        }

        protected override void OnKeyDown(KeyEventArgs e, int rowIndex) {
            base.OnKeyDown(e, rowIndex);
            // Pressing Space only shows the pressed look; the check happens on key up.
            if (e.KeyCode == Keys.Space) {
                RadioButtonState |= RadioButtonStates.Pressed;
            }
        }

        protected override void OnKeyUp(KeyEventArgs e, int rowIndex) {
            base.OnKeyUp(e, rowIndex);
            if (e.KeyCode == Keys.Space) {
                RadioButtonState &= ~RadioButtonStates.Pressed;
                // With UncheckOnSecondClick, Space on a checked cell clears the column's selection
                // (-1). Otherwise it checks this row, which unchecks all others. Assumes the
                // owning column is a BDataGridViewRadioButtonColumn.
                int rib = Checked && RadioButtonColumn.UncheckOnSecondClick
                    ? -1 : rowIndex;
                RadioButtonColumn.Check(rib);
            }
        }

        /// <param name="location">The <see cref="Point"/> to check.</param>
        /// <param name="rowIndex">The row index of the cell.</param>
        /// <returns>true if the radio button glyph contains the specified <paramref name="location"/>; otherwise, false.</returns>
        protected virtual bool RadioButtonContains(Point location, int rowIndex) {
            // Hit test against the glyph centered in the cell, in cell-relative coordinates, the
            // same as the mouse event locations. Example: a 60x20 cell with a 13x13 glyph puts the
            // glyph at (23, 3).
            bool contains = false;
            if (DataGridView != null) {
                Rectangle rect = DataGridView.GetCellDisplayRectangle(ColumnIndex, rowIndex, false);
                using (Graphics g = Graphics.FromHwnd(DataGridView.Handle)) {
                    Size glyphSize = RadioButtonRenderer.GetGlyphSize(g, System.Windows.Forms.VisualStyles.RadioButtonState.UncheckedNormal);
                    int rbx = (rect.Width - glyphSize.Width) / 2;
                    int rby = (rect.Height - glyphSize.Height) / 2;
                    rect = new Rectangle(rbx, rby, glyphSize.Width, glyphSize.Height);
                    contains = rect.Contains(location);
                }
            }
            return contains;
        }

        protected override void OnMouseDown(DataGridViewCellMouseEventArgs e) {
            base.OnMouseDown(e);
            // Only a left click on the glyph counts. With UncheckOnSecondClick the value toggles;
            // otherwise it becomes true. SetValue then updates the column's CheckedIndex. Hover is
            // cleared while the button is pressed.
            if (e.Button == MouseButtons.Left && RadioButtonContains(e.Location, e.RowIndex)) {
                RadioButtonState &= ~RadioButtonStates.Hot;
                RadioButtonState |= RadioButtonStates.Pressed;
                bool @checked = Checked;
                SetValue(e.RowIndex, RadioButtonColumn.UncheckOnSecondClick ? !@checked : true);
            }
        }

        protected override void OnMouseLeave(int rowIndex) {
            base.OnMouseLeave(rowIndex);
            RadioButtonState &= ~RadioButtonStates.Hot;
        }

        protected override void OnMouseMove(DataGridViewCellMouseEventArgs e) {
            base.OnMouseMove(e);
            if (RadioButtonContains(e.Location, e.RowIndex)) {
                RadioButtonState |= RadioButtonStates.Hot;
            }
            else {
                RadioButtonState &= ~RadioButtonStates.Hot;
            }
        }

        protected override void OnMouseUp(DataGridViewCellMouseEventArgs e) {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Left && RadioButtonContains(e.Location, e.RowIndex)) {
                // Releasing over the glyph returns to the hover look.
                RadioButtonState |= RadioButtonStates.Hot;
                RadioButtonState &= ~RadioButtonStates.Pressed;
            }
        }

        /// <summary>
        /// <para>Paints the background, borders and the radio button of this <see cref="BDataGridViewRadioButtonCell"/>.</para>
        /// <para>The <see cref="RadioButtonColumn"/>.<see cref="BDataGridViewRadioButtonColumn.CheckedIndex"/> property is used to discover
        /// whether the radio button is checked. The background is the specified <paramref name="cellBounds"/> filled with the color of the current
        /// state of the <see cref="BDataGridViewCell"/>.</para>
        /// </summary>
        /// <param name="graphics">A <see cref="Graphics"/> to paint with.</param>
        /// <param name="clipBounds">A <see cref="Rectangle"/> representing the bounds to clip the paint in.</param>
        /// <param name="cellBounds">A <see cref="Rectangle"/> representing the bounds of the <see cref="BDataGridViewRadioButtonCell"/>
        /// to paint on.</param>
        /// <param name="rowIndex">The row index of the current <see cref="BDataGridViewRadioButtonCell"/>.</param>
        /// <param name="cellState">A bitwise combination of DataGridViewElementStates values that indicates the state of the cell.</param>
        /// <param name="value">The value of the cell to paint.</param>
        /// <param name="formattedValue">The formatted value of the cell to paint.</param>
        /// <param name="errorText">A String that represents the current cell's associated error text.</param>
        /// <param name="cellStyle">A <see cref="DataGridViewCellStyle"/> representing the cell's style.</param>
        /// <param name="advancedBorderStyle">A <see cref="DataGridViewAdvancedBorderStyle"/> representing the borders to paint.</param>
        /// <param name="paintParts">A bitwise combination of DataGridViewPaintParts values that specifies the parts of the cell to paint.</param>
        protected override void OnPaint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts) {

            base.OnPaint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);

            // Check radio button if it is required.
            if (rowIndex > -1 && this.OwningColumn != null) {
                // The checked bit is resynced from the column's CheckedIndex on every paint. The
                // field is written directly so painting does not trigger another invalidation.
                if (RadioButtonColumn.CheckedIndex == rowIndex) {
                    // Check if it has been checked already.
                    if ((RadioButtonState & RadioButtonStates.Checked) == 0) {
                        _RadioButtonState |= RadioButtonStates.Checked;
                    }
                }
                else if ((RadioButtonState & RadioButtonStates.Checked) != 0) {
                    _RadioButtonState &= ~RadioButtonStates.Checked;
                }
            }

            Color backColor = cellStyle.BackColor;
            // Selected cells use the selection back color, and read-only cells are darkened on top
            // of either color.
            if ((cellState & DataGridViewElementStates.Selected) != 0) {
                backColor = cellStyle.SelectionBackColor;
            }
            if ((cellState & DataGridViewElementStates.ReadOnly) != 0) {
                backColor = ControlPaint.Dark(backColor);
            }
            // Drawn in order: background, then border, then the glyph on top.
            graphics.FillRectangle(new SolidBrush(backColor), cellBounds);
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle);
            PaintRadioButton(graphics, cellBounds);
        }

        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, System.ComponentModel.TypeConverter formattedValueTypeConverter, System.ComponentModel.TypeConverter valueTypeConverter) {
            return formattedValue;
        }

        public void PrepareEditingCellForEdit(bool selectAll) {
        }

        /// <summary>
        /// After the base stores the value, a bool Value syncs the Checked bit and the column. True
        /// makes this row the column's checked row, and false on the checked row sets the column's CheckedIndex to -1.
        /// Non-bool values change neither.
        /// </summary>
        protected override bool SetValue(int rowIndex, object value) {
            bool set = base.SetValue(rowIndex, value);
            if (Value is bool) {
                if ((bool)Value) {
                    RadioButtonState |= RadioButtonStates.Checked;
                    if (RadioButtonColumn != null) {
                        RadioButtonColumn.CheckedIndex = rowIndex;
                    }
                }
                else {
                    RadioButtonState &= ~RadioButtonStates.Checked;
                    if (RadioButtonColumn != null && RadioButtonColumn.CheckedIndex == rowIndex) {
                        RadioButtonColumn.CheckedIndex = -1;
                    }
                }
            }
            return set;
        }

        /// <summary>
        /// Invalidates the radio button cell to update the display when its state changes.
        /// </summary>
        protected virtual void OnRadioButtonStateChanged() {
            // Cells with no row or column index (-1) are not invalidated.
            if (RowIndex > -1 && ColumnIndex > -1) {
                this.DataGridView.InvalidateCell(ColumnIndex, RowIndex);
            }
        }

        protected virtual void PaintRadioButton(Graphics graphics, Rectangle bounds) {
            // A read-only cell keeps only the Checked bit and adds Disabled, which drops the hover
            // and press looks.
            RadioButtonStates rbs = RadioButtonState;
            if (ReadOnly) {
                rbs &= RadioButtonStates.Checked;
                rbs |= RadioButtonStates.Disabled;
            }
            if (VisualStyleElementCore != null) {
                // The theme state id is the combined flags plus one. Example: Checked|Hot (5)
                // gives 6.
                VisualStyleRenderer vsr = new VisualStyleRenderer(VisualStyleElementCore.ClassName, VisualStyleElementCore.Part, (int)rbs + 1);
                vsr.DrawBackground(graphics, bounds);
                return;
            }
            Size rbSize = RadioButtonRenderer.GetGlyphSize(graphics, (System.Windows.Forms.VisualStyles.RadioButtonState)((int)rbs + 1));
            // The glyph's height is centered vertically, and the rectangle keeps the cell's full
            // width.
            int rby = bounds.Top + ((bounds.Height - rbSize.Height) / 2);
            bounds = new Rectangle(bounds.Left, rby, bounds.Width, rbSize.Height);
            ButtonState pt = ButtonState.Normal;
            if ((rbs & RadioButtonStates.Pressed) != 0) {
                pt |= ButtonState.Pushed;
            }
            // Read-only replaces the pushed look with Inactive; Checked is then added back.
            if (ReadOnly) {
                pt = ButtonState.Inactive;
            }
            if ((rbs & RadioButtonStates.Checked) != 0) {
                pt |= ButtonState.Checked;
            }
            ControlPaint.DrawRadioButton(graphics, bounds, pt);
        }

        /// <summary>
        /// A bool becomes "True" or "False"; any other value gives null.
        /// </summary>
        protected virtual string GetFormattedValue(object value) {
            if (value is bool) {
                return value.ToString();
            }
            return null;
        }

        /// <summary>
        /// Anything that does not parse as a bool, null included, reads as false.
        /// </summary>
        protected virtual bool ParseFormattedValue(object formattedValue) {
            string str = formattedValue as string;
            bool value;
            if (bool.TryParse(str, out value)) {
                return value;
            }
            return false;
        }

        #endregion Methods

        #region Properties

        /// <summary>
        /// Gets or sets the combined states of this <see cref="BDataGridViewRadioButtonCell"/> as an instance of the
        /// <see cref="RadioButtonStates"/> enumeration.
        /// </summary>
        protected virtual RadioButtonStates RadioButtonState {
            get {
                return _RadioButtonState;
            }
            set {
                // Only a real change stores the state and repaints, so repeated mouse moves do not
                // keep invalidating the cell.
                if (value != _RadioButtonState) {
                    _RadioButtonState = value;
                    OnRadioButtonStateChanged();
                }
            }
        }

        public object EditingCellFormattedValue {
            get { return GetFormattedValue(Value); }
            set {
                Value = ParseFormattedValue(value);
            }
        }

        public bool EditingCellValueChanged {
            get { return _EditingCellValueChanged; }
            set { _EditingCellValueChanged = value; }
        }

        public override Type FormattedValueType {
            get { return typeof(bool); }
        }

        public override System.Type ValueType {
            get { return typeof(bool); }
        }

        protected virtual VisualStyleElement VisualStyleElementCore {
            get {
                // A theme element is used only while visual styles are on. Null makes
                // PaintRadioButton fall back to ControlPaint.
                if (Application.RenderWithVisualStyles) {
                    if(_VisualStyleElementCore == null) {
                        _VisualStyleElementCore = VisualStyleElement.Button.RadioButton.UncheckedNormal;
                    }
                    return _VisualStyleElementCore;
                }
                return null;
            }
            set {
                _VisualStyleElementCore = value;
            }
        }

        public virtual BDataGridViewRadioButtonColumn RadioButtonColumn {
            get {
                return this.OwningColumn as BDataGridViewRadioButtonColumn;
            }
        }

        public virtual bool Checked {
            get {
                // A null or non-bool Value counts as unchecked. The setter writes only on a
                // change.
                return (Value is bool) && (bool)Value;
            }
            set {
                if (Checked != value) {
                    Value = value;
                }
            }
        }

        #endregion Properties

        #region IBDataGridViewCell interface implementation

        /// <summary>
        /// Exposes the protected GetValue and SetValue so the column can reach them through the
        /// interface.
        /// </summary>
        object IBDataGridViewCell.GetValue(int rowIndex) {
            return GetValue(rowIndex);
        }

        bool IBDataGridViewCell.SetValue(int rowIndex, object value) {
            return SetValue(rowIndex, value);
        }

        #endregion IBDataGridViewCell interface implementation
    }

    #endregion BDataGridViewRadioButtonCell class
}
