#region Using directives

using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Extension;
using System;
using System.Windows.Forms;
using REX.Bridges.Common.Geometry;

#endregion

namespace REX.Bridges.Common.Resources.Dialogs.Common {
    #region BDataGridViewEditBoxEditingControl class

    /// <summary>
    /// Borderless edit box hosted by a BDataGridView as a cell's editor. It tracks whether its text
    /// differs from the value it was loaded with, and it hands CorrectText back to the grid as the
    /// formatted value, not the raw Text.
    /// </summary>
    public class BDataGridViewEditBoxEditingControl<T> : BEditBox, IBDataGridViewUnitObjectEditingControl, IDataGridViewEditingControl {
        #region Fields

        protected const string EditingControlDataGridViewPropertyName = "EditingControlDataGridView";

        BDataGridView _DataGridView;

        string _InitializationValue;
        bool _ValueChanged;

        bool _EditingControlValueChanged;
        int _EditingControlRowIndex = -1;

        #endregion Fields

        #region Constructors

        static BDataGridViewEditBoxEditingControl() {
        }

        public BDataGridViewEditBoxEditingControl() {
            // The grid, not the tab order, moves focus between cells.
            TabStop = false;
            Initialize(this);
            RememberCorrect = true;
            ValidateOnLostFocus = true;
        }

        /// <summary>
        /// The column's painting and parsing boxes also use this, so they look like the editing
        /// control.
        /// </summary>
        public static void Initialize(BEditBox editBox) {
            editBox.BorderStyle = BorderStyle.None;
        }

        #endregion Constructors

        #region Methods

        /// <param name="e">A <see cref="System.EventArgs"/> containing all event data.</param>
        protected override void OnBackColorChanged(EventArgs e) {
            // The parent panel gets the same color, so no differently coloured margin shows around
            // the borderless box.
            if (Parent != null) {
                Parent.BackColor = BackColor;
            }
            base.OnBackColorChanged(e);
        }

        /// <param name="e">A <see cref="System.EventArgs"/> containing all event data.</param>
        protected override void OnTextChanged(EventArgs e) {
            base.OnTextChanged(e);
            // Dirty state is judged against the loaded text. Only a change away from it notifies
            // the grid. Typing back to the original text clears the flag without a second
            // notification.
            bool editingControlValueChanged = (Text != InitializationValue);
            _EditingControlValueChanged = editingControlValueChanged;
            if (editingControlValueChanged) {
                NotifyDataGridViewOfValueChange();
            }
        }

        protected virtual void NotifyDataGridViewOfValueChange() {
            // Assumes DataGridView has been assigned. _ValueChanged stays true once set; nothing
            // here resets it.
            _ValueChanged = true;
            DataGridView.NotifyCurrentCellDirty(true);
        }

        /// <summary>
        /// Sets the error text.
        /// using specified text.
        /// </summary>
        /// <param name="errorText">A <see cref="System.String"/> indicating the error text
        /// to be made visible. If there is no error to report as yet, the empty string or null value should be used.
        /// In this case the error text will be hidden.
        /// </param>
        public override void SetErrorText(string errorText) {
            // The error is shown against the grid's editing panel. A null or empty text hides it.
            // Without a grid the call does nothing.
            if (DataGridView != null) {
                BExtensionControl.SetErrorText(DataGridView, DataGridView.EditingPanel, errorText);
            }
        }

        #endregion Methods

        #region IDataGridViewEditingControl Interface implementation

        /// <summary>
        /// Applies the specified cell style to the editing control.
        /// </summary>
        /// <param name="dataGridViewCellStyle">A <see cref="DataGridViewCellStyle"/>
        /// that represents the style of the cell without changing the value of the control.</param>
        /// <exception cref="ArgumentNullException">The <paramref name="dataGridViewCellStyle"/> 
        /// is a null reference.</exception>
        void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle) {
            TextAlign = BDataGridView.GetHorizontalAlignment(dataGridViewCellStyle.Alignment);
            BackColor = dataGridViewCellStyle.BackColor;
            Font = dataGridViewCellStyle.Font;
            ForeColor = dataGridViewCellStyle.ForeColor;
        }

        /// <summary>
        /// When implemented in a derived class, determines whether the specified key
        /// is a regular input key that the editing control should process or a special
        /// key that the <see cref="T:System.Windows.Forms.DataGridView"/> should process.
        /// </summary>
        /// <param name="keyData">One of the <see cref="T:System.Windows.Forms.Keys"/> values
        /// that represents the key that was pressed.</param>
        /// <param name="dataGridViewWantsInputKey"><see langword="true"/> to specify that the
        /// <see cref="T:System.Windows.Forms.DataGridView"/> wants to process the
        /// specified key; otherwise, <see langword="false"/>.</param>
        /// <returns>
        /// true to indicate that the key specified by the keyData parameter should be processed
        /// by the editing control; otherwise, false.
        /// </returns>
        bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey) {
            // Only the key code is compared; modifiers matter only for Return. Returning true
            // keeps the key in the box. Otherwise the box takes the key only when the grid does
            // not want it. Example: in left-to-right text, Left stays in the box until the caret
            // is at 0 with no selection, and then the grid moves to the previous cell.
            switch (keyData & Keys.KeyCode) {
                case Keys.Prior:
                case Keys.Next:
                    // PageUp and PageDown stay in the box while its text is modified.
                    if (_EditingControlValueChanged) {
                        return true;
                    }
                    break;
                case Keys.End:
                case Keys.Home:
                    // Home and End stay in the box unless the whole text is selected.
                    if (SelectionLength != Text.Length) {
                        return true;
                    }
                    break;
                case Keys.Left:
                    if ((RightToLeft == RightToLeft.No
                        && (SelectionLength != 0 || SelectionStart != 0))
                        || (RightToLeft == RightToLeft.Yes
                        && (SelectionLength != 0 || SelectionStart != Text.Length))) {
                        return true;
                    }
                    break;
                case Keys.Up:
                    // Up and Down are kept only when the text has line breaks to move across.
                    if (Text.IndexOf(Environment.NewLine) >= 0
                        && SelectionStart + SelectionLength >= Text.IndexOf(Environment.NewLine)) {
                        return true;
                    }
                    break;
                case Keys.Right:
                    if (RightToLeft == RightToLeft.No
                        && (SelectionLength != 0 || SelectionStart != Text.Length)) {
                        return true;
                    }
                    if (RightToLeft == RightToLeft.Yes
                        && (SelectionLength != 0 || SelectionStart != 0)) {
                        return true;
                    }
                    break;
                case Keys.Down:
                    int selectionEndIndex = SelectionStart + SelectionLength;
                    if (Text.IndexOf(Environment.NewLine, selectionEndIndex) != -1) {
                        return true;
                    }
                    break;
                case Keys.Delete:
                    if (SelectionLength > 0 || SelectionStart < Text.Length) {
                        return true;
                    }
                    break;
                case Keys.Return:
                    // Shift+Return alone, without Control or Alt, is kept only for a multiline box
                    // that accepts returns.
                    if ((keyData & (Keys.Shift | Keys.Control | Keys.Alt)) == Keys.Shift
                        && Multiline && AcceptsReturn) {
                        return true;
                    }
                    break;
                default:
                    break;
            }
            return !dataGridViewWantsInputKey;
        }

        /// <summary>
        /// Retrieves the formatted value of the cell in the control's current state.
        /// </summary>
        /// <param name="context"> A bitwise combination of <see cref="T:System.Windows.Forms.DataGridViewDataErrorContexts"/>
        /// values that specifies the context in which the data is needed.</param>
        /// <returns>An <see cref="T:System.Object"/> that contains the formatted value of the cell.</returns>
        object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context) {
            return CorrectText;
        }

        /// <summary>
        /// Prepares the currently selected cell for editing.
        /// </summary>
        /// <param name="selectAll"><see langword="true"/> to select all of the cell's content; 
        /// otherwise selects only the text of the cell as entered by the user.</param>
        void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll) {
            // Clears any error left from a previous edit and validates the loaded text before the
            // selection is set. Without selectAll the caret goes to the end.
            SetErrorText(null);
            ValidateControl(Text);
            if (selectAll) {
                SelectAll();
            }
            else {
                if (Text != null) {
                    SelectionStart = Text.Length;
                }
            }
        }

        DataGridView IDataGridViewEditingControl.EditingControlDataGridView {
            get { return DataGridView; }
            set {
                BDataGridView dataGridView = value as BDataGridView;
                // Only a BDataGridView or null is accepted. Any other grid type is rejected
                // through BException.
                if ((value != null) && (dataGridView == null)) {
                    BException.ThrowInvalidCastException(EditingControlDataGridViewPropertyName, value.GetType(), typeof(BDataGridView));
                }
                DataGridView = dataGridView;
            }
        }

        /// <summary>
        /// Gets or sets the formatted value of the cell being edited.
        /// </summary>
        /// <value>An <see cref="T:System.Object"/> that contains the formatted value of
        /// the cell being edited.</value>
        object IDataGridViewEditingControl.EditingControlFormattedValue {
            get {
                return CorrectText;
            }
            set {
                // The loaded string becomes the baseline for change detection. A null, empty or
                // non-string value resets the box instead of assigning Text; a non-string value
                // also leaves the baseline null.
                string s = value as string;
                _InitializationValue = s;
                if (!string.IsNullOrEmpty(s)) {
                    Text = s;
                }
                else {
                    Reset();
                }
                ValidateControl2(false);
            }
        }

        /// <summary>
        /// When implemented in a derived class, gets or sets the index of the hosting cell's
        /// parent row.
        /// </summary>
        /// <value>The index of the parent row of the cell being edited. If the editing control is
        /// not yet assigned to a cell, the value of this property is -1.</value>
        int IDataGridViewEditingControl.EditingControlRowIndex {
            get { return _EditingControlRowIndex; }
            set { _EditingControlRowIndex = value; }
        }

        /// <summary>
        /// Determines whether the value of the cell being edited has changed.
        /// </summary>
        /// <value><see langword="true"/> if the value of the cell being edited has changed;
        /// otherwise, <see langword="false"/>.</value>
        bool IDataGridViewEditingControl.EditingControlValueChanged {
            get {
                // Besides the tracked flag, the value counts as changed when Text and the baseline
                // are both non-empty and differ. If either is empty, only the flag decides.
                bool modified = _EditingControlValueChanged
                    || (Text != InitializationValue && !string.IsNullOrEmpty(Text) && !string.IsNullOrEmpty(InitializationValue));
                return modified;
            }
            set {
                _EditingControlValueChanged = value;
            }
        }

        /// <summary>
        /// Gets the cursor that is displayed when the mouse pointer is over the editing panel but not over the editing control.
        /// </summary>
        /// <value>A <see cref="T:System.Windows.Forms.Cursor"/> that represents the cursor displayed when the mouse pointer
        /// is over the editing panel but not the editing control.</value>
        Cursor IDataGridViewEditingControl.EditingPanelCursor {
            get { return Cursors.Default; }
        }

        /// <summary>
        /// Gets a value indicating whether the cell's editing control must be repositioned when
        /// the value of the <see cref="T:System.Windows.Forms.IDataGridViewEditingControl"/>.<see cref="P:System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged"/>
        /// property changes.
        /// </summary>
        /// <value><see langword="true"/> if the cell's editing control must be repositioned
        /// when the <see cref="P:System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged"/>
        /// property value changes; otherwise, false.</value>
        bool IDataGridViewEditingControl.RepositionEditingControlOnValueChange {
            get { return false; }
        }

        #endregion IDataGridViewEditingControl Interface implementation

        #region Properties

        public virtual BDataGridView DataGridView {
            get { return _DataGridView; }
            set { _DataGridView = value; }
        }

        public virtual string InitializationValue {
            get { return _InitializationValue; }
        }

        protected virtual bool ValueChanged {
            get { return _ValueChanged; }
        }
        #endregion Properties
    }

    #endregion BDataGridViewEditBoxEditingControl class
}
