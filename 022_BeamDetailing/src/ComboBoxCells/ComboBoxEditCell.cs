using System;


using System.Windows.Forms;





namespace ComboBoxCells

{
    /// <summary>
    /// Combo cell edited through GridComboEditor, holding its value as a string.
    /// </summary>
    class ComboBoxEditCell : DataGridViewComboBoxCell

    {

      Autodesk.REX.Controls.REXComboBox comboBox;



      public ComboBoxEditCell()

        : base()

      {

        // Set up as a list-only text combo that does not validate entries against the list.
        comboBox = new Autodesk.REX.Controls.REXComboBox();

        comboBox.TextBoxMode = false;

        comboBox.ListValidation = false;

        comboBox.DataType = Autodesk.REX.Controls.Common.EControlType.Text;

      }



      public override object Clone()

      {

        // Returns a copy of the cell, keeping items, data source and style of the source cell.
        return base.Clone();

      }



      public override Type EditType

      {

        get

        {

          return typeof(DataGridEditors.GridComboEditor);

        }

      }



      public override Type ValueType

      {

        get

        {

          return typeof(string);

        }

      }



      public override object DefaultNewRowValue

      {

        get

        {

          return "";

        }

      }



      public override void InitializeEditingControl(int rowIndex, object initialFormattedValue,

        DataGridViewCellStyle dataGridViewCellStyle)

      {

        DataGridEditors.GridComboEditor editor = (DataGridEditors.GridComboEditor)DataGridView.EditingControl;



        // Die Änderungen von vorher erstmal vergessen

        editor.SelectedIndexChanged -= new EventHandler(OnEditorSelectedIndexChanged);



        // The handler is detached before base initialisation and reattached at the end, so setting
        // the value during setup does not write back into the cell.
        base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);



        // Ändere SelectedIndex nur, wenn der Wert nicht leer ist. Damit wird das

        // Ereignis SelectedIndexChanged reduziert

        if (Value != null && String.Empty != Value.ToString())

        {

          editor.SetValue(Value.ToString());

        }

        else

        {

          editor.SelectedIndex = -1;

        }



        // Behalte Änderungen, ändere Wert der Matrix

        editor.SelectedIndexChanged += new EventHandler(OnEditorSelectedIndexChanged);

      }



      private void OnEditorSelectedIndexChanged(object sender, EventArgs e)

      {

        // Aktualisiere den Wert während der Bearbeitung

        if (IsInEditMode)

        {

          DataGridEditors.GridComboEditor editor = sender as DataGridEditors.GridComboEditor;



          // The cell takes the editor's SelectedText, not the selected item itself.
          Value = editor.SelectedText;

        }

      }

    }

}
