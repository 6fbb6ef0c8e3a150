/*
 * Provides a string-valued combo cell that edits through GridComboEditing.GridComboEditor and
 * copies the editor's SelectedText back into Value. Each time editing starts, the cell re-wires
 * its selection handler on the grid's editing control. The handler acts only while this cell is in
 * edit mode.
 */
using System.Windows.Forms;
using Autodesk.REX.Controls;
using System;
using Autodesk.REX.Controls.Common;


namespace GridCells
{
    internal class GridComboCell : DataGridViewComboBoxCell
    {
        private REXComboBox comboBox;

        public GridComboCell()
        {
            this.comboBox = new REXComboBox();
            this.comboBox.TextBoxMode = false;
            this.comboBox.ListValidation = false;
            this.comboBox.DataType = EControlType.EControlList;
        }

        public override object Clone()
        {
            return new GridComboCell();
        }

        public override Type EditType {
            get {
                return typeof(GridComboEditing.GridComboEditor);
            }
        }

        public override Type ValueType {
            get {
                return typeof(string);
            }
        }

        public override object DefaultNewRowValue {
            get {
                return "";
            }
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            GridComboEditing.GridComboEditor editor = (GridComboEditing.GridComboEditor)base.DataGridView.EditingControl;
            // Detached while the stored value is loaded below, so that loading does not write back
            // into Value; removing before adding also keeps this cell from subscribing twice over
            // repeated edits.
            editor.SelectedIndexChanged -= new EventHandler(OnEditorSelectedIndexChanged);
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
            // A null or empty Value, such as the "" default of a new row, clears the selection
            // instead of looking up an item.
            if (this.Value != null && string.Empty != this.Value.ToString()) {
                editor.SetValue(this.Value.ToString());
            }
            else {
                editor.SelectedIndex = -1;
            }
            editor.SelectedIndexChanged += new EventHandler(OnEditorSelectedIndexChanged);
        }

        void OnEditorSelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.IsInEditMode) {
                GridComboEditing.GridComboEditor editor = sender as GridComboEditing.GridComboEditor;
                this.Value = editor.SelectedText;
            }
        }
    }
}
