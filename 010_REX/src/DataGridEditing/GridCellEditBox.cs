// The engine's grid editing of a unit value (010's RexGridControls.RexUnitCell edits through it):
// an edit box that a DataGridView hosts as a cell editor, and the rule a cell's value must pass.
using System;
using System.Windows.Forms;
using Autodesk.REX.Controls;

namespace DataGridEditing
{
    /// <summary>
    /// The extra rule a grid cell's value must pass: the value in base units, and the cell's row,
    /// column and grid.
    /// </summary>
    public delegate bool DataGridREXEditBoxValidation(double value, int rowIndex, int columnIndex, DataGridView grid);

    /// <summary>
    /// Edit box that a DataGridView hosts as a cell editor. The cell registers it with the unit
    /// manager; the grid assigns the owning grid and row index before editing starts.
    /// </summary>
    public class GridCellEditBox : REXEditBox, IDataGridViewEditingControl
    {
        #region Private Members
        protected bool ValueChangedFlag = false;
        protected DataGridView OwningGrid = null;
        private int rowIndex;
        #endregion

        #region Constructor
        public GridCellEditBox()
        {
        }
        #endregion

        #region Properties
        public DataGridView EditingControlDataGridView
        {
            get { return OwningGrid; }
            set { OwningGrid = value; }
        }

        public object EditingControlFormattedValue
        {
            get { return Text; }
            set
            {
                Text = value == null ? "" : value.ToString();
                NotifyDataGridViewOfValueChange();
            }
        }

        public virtual int EditingControlRowIndex
        {
            get { return rowIndex; }
            set { rowIndex = value; }
        }

        public bool EditingControlValueChanged
        {
            get { return ValueChangedFlag; }
            set { ValueChangedFlag = value; }
        }

        public virtual Cursor EditingPanelCursor
        {
            get { return Cursors.IBeam; }
        }

        public virtual bool RepositionEditingControlOnValueChange
        {
            get { return false; }
        }
        #endregion

        #region Methods
        void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            Font = dataGridViewCellStyle.Font;
            ForeColor = dataGridViewCellStyle.ForeColor;
            BackColor = dataGridViewCellStyle.BackColor;
        }

        bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            // The caret keys stay with the box while they move inside the text; everything the
            // grid claims otherwise (navigation, Enter, Tab) goes to the grid.
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Left:
                    return SelectionStart > 0 || SelectionLength > 0;
                case Keys.Right:
                    return SelectionStart < TextLength || SelectionLength > 0;
                case Keys.Home:
                case Keys.End:
                case Keys.Delete:
                case Keys.Back:
                    return true;
            }
            return !dataGridViewWantsInputKey;
        }

        object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return Text;
        }

        void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)
        {
            if (selectAll)
                SelectAll();
            else
                SelectionStart = TextLength;
        }
        #endregion

        #region Protected methods
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            NotifyDataGridViewOfValueChange();
        }

        /// <summary>
        /// Marks the cell dirty so the grid commits the text when editing ends.
        /// </summary>
        protected virtual void NotifyDataGridViewOfValueChange()
        {
            ValueChangedFlag = true;
            if (OwningGrid != null) OwningGrid.NotifyCurrentCellDirty(true);
        }
        #endregion
    }
}
