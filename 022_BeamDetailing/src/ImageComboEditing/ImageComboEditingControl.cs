/*
 * Image combo box that serves as the in-cell editor of a DataGridView. The grid sets the grid
 * reference, row index and formatted value through the IDataGridViewEditingControl properties and
 * reads the chosen entry back as an Image. Each selection change, including one made from code, is
 * reported to the grid as a change of the current cell. The drop-down is disabled, so the list
 * cannot be opened.
 */
using System;

using System.Windows.Forms;

using System.Drawing;




namespace ImageComboEditing

{
  class ImageComboEditingControl : Autodesk.REX.Controls.REXImageComboBox, IDataGridViewEditingControl

  {

     private DataGridView dataGridView;

     private object formattedValue;

     private int rowIndex;

     private Boolean valueChanged;



     public ImageComboEditingControl()

     {

       // On dispose the control takes itself out of the grid's Controls, which needs
       // EditingControlDataGridView to be set by then.
       Disposed += new System.EventHandler(OnControlDisposed);

     }



     private void OnControlDisposed( object sender, System.EventArgs e)

     {

       if (EditingControlDataGridView.Controls.Contains(this))

       {

         EditingControlDataGridView.Controls.Remove(this);

       }

     }



     #region IDataGridViewEditingControl Members

     public virtual System.Windows.Forms.DataGridView EditingControlDataGridView

     {

       get

       {

         return this.dataGridView;

       }

       set

       {

         this.dataGridView = value;

       }

     }



     /// <summary>
     /// Only stored: setting it does not change the selection, and the grid's formatted value is
     /// read from the selection instead.
     /// </summary>
     public virtual object EditingControlFormattedValue

     {

       get

       {

         return this.formattedValue;

       }

       set

       {

         this.formattedValue = value;

       }

     }



     public virtual int EditingControlRowIndex

     {

       get

       {

         return this.rowIndex;

       }

       set

       {

         this.rowIndex = value;

       }

     }



     public virtual bool EditingControlValueChanged

     {

       get

       {

         return this.valueChanged;

       }

       set

       {

         this.valueChanged = value;

       }

     }



     public virtual System.Windows.Forms.Cursor EditingPanelCursor

     {

       get

       {

         return System.Windows.Forms.Cursors.Default;

       }

     }



     public virtual bool RepositionEditingControlOnValueChange

     {

       get

       {

         return false;

       }

     }



     /// <summary>
     /// No cell style is applied, so the control keeps its own look.
     /// </summary>
     void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle)

     {

     }



     bool IDataGridViewEditingControl.EditingControlWantsInputKey(System.Windows.Forms.Keys key, bool dataGridViewWantsInputKey)

     {

       // Lass alle Tasten zu dem DataGridView durch, die die Zelle nicht selber verarbeiten.

       return !dataGridViewWantsInputKey;

     }



     object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)

     {

       // Gib das aktuell ausgewählte Item als Bild zurück

       if (this.SelectedIndex != -1)

       {

         Autodesk.REX.Controls.REXImageComboBoxItem i =

           (Autodesk.REX.Controls.REXImageComboBoxItem)Items[this.SelectedIndex];

         // An item's own Image wins over its ImageIndex; an index of -1 means no image, and null
         // is then returned, as with no selection.
         if (i.Image != null)

         {

           return i.Image;

         }

         else

         {

           if (i.ImageIndex != -1)

           {

             // The image is looked up in the control's ImageList by the item's index.
             return ImageList.Images[i.ImageIndex];

           }

         }

       }



       return null;

     }



     /// <summary>
     /// Nothing to prepare, so selectAll has no effect.
     /// </summary>
     void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)

     {

     }



     protected override void OnSelectedIndexChanged(EventArgs e)

     {

       // Das SelectedIndexChanged Ereignis tritt auch auf,

       // wenn der Wert von SelectedIndex vom Programmcode gesetzt wird

       base.OnSelectedIndexChanged(e);



       // Benachrichtige das DataGridView, dass der Inhalt der Zelle geändert wurde.

       EditingControlDataGridView.NotifyCurrentCellDirty(true);

       // The cell is flagged dirty so the grid learns of the change, and the flag is then cleared
       // again right away.
       EditingControlDataGridView.NotifyCurrentCellDirty(false);

     }



     // Schalte das Aufklappen der ComboBox ab

     protected override void OnDropDown(EventArgs e)

     {

     }



     #endregion

  }

}
