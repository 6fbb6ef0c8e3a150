/*
 * A combo box that works as the in-cell editor for a BDataGridView cell. The grid pushes the
 * cell's text in through EditingControlFormattedValue, which stores it as the initialization
 * value, and reads CorrectText back when it commits. Text and selection changes are compared with
 * that initialization value and reported to the grid through NotifyDataGridViewOfValueChange,
 * which needs DataGridView to have been assigned first through EditingControlDataGridView. Arrow,
 * Home and End keys go to the grid for cell navigation. With Alt held they stay in the control,
 * and OnKeyDown turns them into caret and selection moves inside the text.
 */
using System;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BDataGridViewComboBoxEditingControl<T> : BComboBox, IBDataGridViewUnitObjectEditingControl
    {
        /// <summary>
        /// Property name reported in the invalid-cast exception raised by the
        /// EditingControlDataGridView setter.
        /// </summary>
        protected const string EditingControlDataGridViewPropertyName = "EditingControlDataGridView";

        private BDataGridView _DataGridView;
        /// <summary>
        /// Text the grid supplied when editing began, and the baseline that OnTextChanged and
        /// EditingControlValueChanged compare the current Text against.
        /// </summary>
        private string _InitializationValue;
        /// <summary>
        /// Set once any change has been reported to the grid, and exposed through ValueChanged.
        /// </summary>
        private bool _ValueChanged;
        /// <summary>
        /// Backs EditingControlValueChanged; OnTextChanged overwrites it on every text change, so
        /// typing back the initial text clears it again.
        /// </summary>
        private bool _EditingControlValueChanged;
        /// <summary>
        /// -1 means the grid has not assigned a row yet.
        /// </summary>
        private int _EditingControlRowIndex = -1;

        public BDataGridViewComboBoxEditingControl()
        {
            TabStop = false;
            Initialize(this);
            // OwnerDrawVariable makes the MeasureItem and DrawItem handlers below responsible for
            // item size and drawing.
            DrawMode = DrawMode.OwnerDrawVariable;
            DropDownStyle = ComboBoxStyle.DropDown;
            DrawItem += BDataGridViewComboBoxEditingControl_DrawItem;
            MeasureItem += BDataGridViewComboBoxEditingControl_MeasureItem;
            RememberCorrect = true;
            ValidateOnLostFocus = true;
        }

        public static void Initialize(BComboBox editBox)
        {
        }

        void BDataGridViewComboBoxEditingControl_MeasureItem(object sender, MeasureItemEventArgs e)
        {
            // Every list item gets a fixed height of 13 and width of 200 pixels, whatever its
            // text.
            e.ItemHeight = 13;
            e.ItemWidth = 200;
        }

        void BDataGridViewComboBoxEditingControl_DrawItem(object sender, DrawItemEventArgs e)
        {
        }

        protected override void OnBackColorChanged(EventArgs e)
        {
            // The parent is the grid's editing panel that hosts this control, so it takes the same
            // colour and no differently coloured strip shows around the box.
            if (Parent != null)
            {
                Parent.BackColor = BackColor;
            }
            base.OnBackColorChanged(e);
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            // Only a real selection (index 0 or more) marks the cell dirty; clearing the selection
            // to -1 does not.
            if (SelectedIndex > -1)
            {
                NotifyDataGridViewOfValueChange();
            }
            si = SelectedIndex;
        }

        int si = -1;

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            // Example: with initialization value "12", typing "123" sets the flag and marks the
            // cell dirty; deleting back to "12" clears the flag but does not notify the grid.
            bool vc = Text != InitializationValue;
            _EditingControlValueChanged = vc;
            if (vc)
            {
                NotifyDataGridViewOfValueChange();
            }
        }

        protected virtual void NotifyDataGridViewOfValueChange()
        {
            _ValueChanged = true;
            // Tells the grid the current cell holds uncommitted changes, so the grid later reads
            // the value through EditingControlFormattedValue.
            DataGridView.NotifyCurrentCellDirty(true);
        }

        public override void SetErrorText(string errorText)
        {
            if (DataGridView != null)
            {
                BExtensionControl.SetErrorText(DataGridView, DataGridView.EditingPanel, errorText);
            }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Alt+Left moves the caret one character left, stopping at 0. With Shift, the start
            // still moves and the length grows by one, so start 3 and length 2 become start 2 and
            // length 3.
            if (!e.Handled && e.KeyCode == Keys.Left && e.Alt)
            {
                if (SelectionStart > 0)
                {
                    SelectionStart = SelectionStart - 1;
                }
                if (!e.Shift)
                {
                    SelectionLength = 0;
                }
                else
                {
                    SelectionLength = SelectionLength + 1;
                }
                e.Handled = true;
            }
            // Alt+Right moves the caret right, up to the end of the text. With Shift the start
            // stays and the length grows by one, which extends the selection to the right.
            if (!e.Handled && e.KeyCode == Keys.Right && e.Alt)
            {
                if (!e.Shift)
                {
                    if (SelectionStart < Text.Length)
                    {
                        SelectionStart = SelectionStart + 1;
                    }
                    SelectionLength = 0;
                }
                else
                {
                    SelectionLength = SelectionLength + 1;
                }
                e.Handled = true;
            }
            // Alt+Home moves the caret to 0. With Shift it selects from 0 up to the old caret, so
            // a caret at 5 selects the first five characters.
            if (!e.Handled && e.KeyCode == Keys.Home && e.Alt)
            {
                int start = SelectionStart;
                SelectionStart = 0;
                if (!e.Shift)
                {
                    SelectionLength = 0;
                }
                else
                {
                    if (start > 0)
                    {
                        SelectionLength = start;
                    }
                }
                e.Handled = true;
            }
            // Alt+End moves the caret to the end. With Shift it selects from the caret to the end,
            // so a text of length 8 with the caret at 3 gets a length of 5.
            if (!e.Handled && e.KeyCode == Keys.End && e.Alt)
            {
                int start = SelectionStart;
                if (!e.Shift)
                {
                    SelectionStart = Text.Length;
                    SelectionLength = 0;
                }
                else
                {
                    if (start < Text.Length)
                    {
                        SelectionLength = Text.Length - start;
                    }
                }
                e.Handled = true;
            }
            // Only keys not consumed above reach the base combo box handling.
            if (!e.Handled)
            {
                base.OnKeyDown(e);
            }
        }

        public virtual BDataGridView DataGridView
        {
            get
            {
                return _DataGridView;
            }
            set
            {
                _DataGridView = value;
            }
        }

        public virtual string InitializationValue
        {
            get
            {
                return _InitializationValue;
            }
        }

        protected virtual bool ValueChanged
        {
            get
            {
                return _ValueChanged;
            }
        }

        #region IDataGridViewEditingControl implementations

        void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            BackColor = dataGridViewCellStyle.BackColor;
            Font = dataGridViewCellStyle.Font;
            ForeColor = dataGridViewCellStyle.ForeColor;
        }

        /// <summary>
        /// Returning true keeps the key in this control; returning false lets the grid process it.
        /// </summary>
        bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            // Let the combo box handle the keys listed when Alt is pressed.
            if ((keyData & Keys.KeyCode) == Keys.Up || (keyData & Keys.KeyCode) == Keys.Down || (keyData & Keys.KeyCode) == Keys.End
                || (keyData & Keys.KeyCode) == Keys.Home || (keyData & Keys.KeyCode) == Keys.Left || (keyData & Keys.KeyCode) == Keys.Right)
            {
                // Arrow, Home and End keys go to the grid for cell navigation unless Alt is held.
                // These are compared by key code, so only these keys match here.
                if ((keyData & Keys.Alt) != Keys.Alt)
                {
                    return false;
                }
                return true;
            }
            else if ((((keyData & Keys.KeyCode) != Keys.Down) && ((keyData & Keys.KeyCode) != Keys.Up)) && ((!DroppedDown || ((keyData & Keys.KeyCode) != Keys.Escape)) && ((keyData & Keys.KeyCode) != Keys.Return)))
            {
                // Any other key except Return, and Escape while the list is open, stays here only
                // if the grid does not want it.
                return !dataGridViewWantsInputKey;
            }
            // Return, and Escape while the list is dropped down, always stay with the combo box.
            return true;
        }

        object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return CorrectText;
        }

        void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)
        {
            // Clears any error left over from a previous edit before validating the text the cell
            // just loaded.
            SetErrorText(null);
            ValidateControl(Text);
            if (selectAll)
            {
                SelectAll();
            }
            else if (Text != null)
            {
                // Without selectAll, the caret goes after the last character.
                SelectionStart = Text.Length;
            }
        }

        DataGridView IDataGridViewEditingControl.EditingControlDataGridView
        {
            get
            {
                return DataGridView;
            }
            set
            {
                // Only a BDataGridView host is accepted: any other grid type raises an
                // invalid-cast exception, and null clears the reference.
                BDataGridView dgv = value as BDataGridView;
                if (value != null && dgv == null)
                {
                    BException.ThrowInvalidCastException(
                        EditingControlDataGridViewPropertyName, value.GetType(), typeof(BDataGridView));
                }
                DataGridView = dgv;
            }
        }

        object IDataGridViewEditingControl.EditingControlFormattedValue
        {
            get
            {
                return CorrectText;
            }
            set
            {
                string text = value as string;
                // Stored even when null or empty, and becomes the baseline for change detection.
                _InitializationValue = text;
                if (!String.IsNullOrEmpty(text))
                {
                    Text = text;
                }
                else
                {
                    // A null or empty value resets the control instead of assigning empty text.
                    Reset();
                }
                ValidateControl2(false);
            }
        }

        int IDataGridViewEditingControl.EditingControlRowIndex
        {
            get
            {
                return _EditingControlRowIndex;
            }
            set
            {
                _EditingControlRowIndex = value;
            }
        }

        bool IDataGridViewEditingControl.EditingControlValueChanged
        {
            get
            {
                // True if OnTextChanged set the flag, or if both texts are non-empty and differ.
                // Example: initial "5" and Text "7" give true; initial "" and Text "7" depend on
                // the flag alone.
                bool vc = _EditingControlValueChanged || (Text != InitializationValue && (!String.IsNullOrEmpty(Text) && !String.IsNullOrEmpty(InitializationValue)));
                return vc;

            }
            set
            {
                _EditingControlValueChanged = value;
            }
        }

        Cursor IDataGridViewEditingControl.EditingPanelCursor
        {
            get
            {
                return Cursors.Default;
            }
        }

        bool IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        {
            get
            {
                // A value change never makes the grid reposition this control.
                return false;
            }
        }

        #endregion IDataGridViewEditingControl implementations
    }
}
