/*
 * Lets an image combo box act as a DataGridView in-cell editor. The grid's host, row and flag
 * properties are only stored, while the value the grid reads back is worked out from the current
 * selection as an Image. Each selection change sends a dirty notification to the host grid.
 * Disposal removes the control from that grid's Controls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using System.Drawing;


namespace EditorControls
{
    internal class ImageComboEditor : REXImageComboBox, IDataGridViewEditingControl
    {
        private object formattedValue;

        private int rowIndex;

        private bool valueChanged;

        public ImageComboEditor()
        {
            base.Disposed += new EventHandler(OnDisposed);
        }

        private void OnDisposed(object sender, EventArgs e)
        {
            if (EditingControlDataGridView.Controls.Contains(this))
            {
                EditingControlDataGridView.Controls.Remove(this);
            }
        }

        private DataGridView dataGridView;

        public virtual DataGridView EditingControlDataGridView
        {
            get {
                return dataGridView;
            }
            set {
                dataGridView = value;
            }
        }

        /// <summary>
        /// Stored only: setting it does not change the selection, and committed values come from
        /// GetEditingControlFormattedValue instead.
        /// </summary>
        public virtual object EditingControlFormattedValue
        {
            get {
                return formattedValue;
            }
            set {
                formattedValue = value;
            }
        }

        public virtual int EditingControlRowIndex
        {
            get {
                return rowIndex;
            }
            set {
                rowIndex = value;
            }
        }

        public virtual bool EditingControlValueChanged
        {
            get {
                return valueChanged;
            }
            set {
                valueChanged = value;
            }
        }

        public virtual Cursor EditingPanelCursor {
            get {
                return Cursors.Default;
            }
        }

        public virtual bool RepositionEditingControlOnValueChange {
            get {
                return false;
            }
        }

        void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle cellStyle)
        {
        }

        bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            // Inverts the grid's preference, so the control handles a key only when the grid does
            // not want it; a key the grid asks for stays with the grid.
            return !dataGridViewWantsInputKey;
        }

        object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            // An item's own Image wins over its ImageIndex into ImageList, and no selection or an
            // item with neither gives null; items must be REXImageComboBoxItem or the cast throws.
            if (this.SelectedIndex != -1) {
                REXImageComboBoxItem item = (REXImageComboBoxItem)this.Items[this.SelectedIndex];
                if (item.Image != null) {
                    return item.Image;
                }
                if (item.ImageIndex != -1) {
                    return this.ImageList.Images[item.ImageIndex];
                }
            }
            return null;
        }

        void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)
        {
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            // Setting the cell dirty and then clearing it signals the change to the grid and
            // leaves the cell not dirty.
            EditingControlDataGridView.NotifyCurrentCellDirty(true);
            EditingControlDataGridView.NotifyCurrentCellDirty(false);
        }

        /// <summary>
        /// Empty and without a base call, so the base class's drop-down handling does not run.
        /// </summary>
        protected override void OnDropDown(EventArgs e)
        {
        }
    }
}
