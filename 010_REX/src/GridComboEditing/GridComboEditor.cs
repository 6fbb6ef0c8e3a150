/*
 * A combo box that acts as a DataGridView cell editor. The grid assigns itself through
 * EditingControlDataGridView and reads the edited value back as the control's Text. Any text
 * change, whether typed or set through EditingControlFormattedValue, raises the shared change flag
 * and marks the grid's current cell dirty.
 */
using System;
using System.Windows.Forms;
using Autodesk.REX.Controls;

namespace GridComboEditing
{
    class GridComboEditor : REXComboBox, IDataGridViewEditingControl
    {
        #region IDataGridViewEditingControl

        #region Private Members
        /// <summary>
        /// Set by every notification and cleared only when the grid writes
        /// EditingControlValueChanged.
        /// </summary>
        protected bool ValueChangedFlag = false;
        /// <summary>
        /// Stays null until the grid assigns it, and notifications skip the grid while it is null.
        /// </summary>
        protected DataGridView OwningGrid = null;
        private int rowIndex;
        #endregion

        #region Constructor/Destructor
        public GridComboEditor()
        {

        }//Ctor
        #endregion

        #region Properties
        public DataGridView EditingControlDataGridView
        {
            get { return OwningGrid; }
            set { OwningGrid = value; }
        }//EditingControlDataGridView

        public object EditingControlFormattedValue
        {
            get
            {
                return Text;
            }//get
            set
            {
                // Assigning Text raises OnTextChanged only if the text differs, so the call below
                // marks the cell dirty even when the text stays the same.
                Text = value.ToString();
                NotifyDataGridViewOfValueChange();
            }//set
        }//EditingControlFormattedValue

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
            get { return Cursors.Default; }
        }

        public virtual bool RepositionEditingControlOnValueChange
        {
            // False, so the grid does not move or resize the editor when its value changes.
            get { return false; }
        }
        #endregion

        #region Methods
        void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
        }

        bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            // Keys the grid wants stay with the grid, and all others go to the combo box.
            return !dataGridViewWantsInputKey;
        }

        object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            // The context is ignored, and the result is the displayed text, as in the property
            // getter.
            return Text;
        }

        void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)
        {

        }
        #endregion

        #region Protected methods

        protected override void OnTextChanged(EventArgs eventargs)
        {
            base.OnTextChanged(eventargs);
            NotifyDataGridViewOfValueChange();
        }

        protected virtual void NotifyDataGridViewOfValueChange()
        {
            ValueChangedFlag = true;
            // Tells the grid the cell holds an uncommitted change.
            if (OwningGrid != null) OwningGrid.NotifyCurrentCellDirty(true);
        }

        protected override void OnDropDown(EventArgs e)
        {
            // Any exception raised while opening the list is discarded and does not reach the
            // grid.
            try
            {
                base.OnDropDown(e);
            }
            catch { }
        }
        #endregion

        #endregion
    }
}
