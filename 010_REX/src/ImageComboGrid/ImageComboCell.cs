/*
 * Treats a grid cell's value as the selected index of a private REX image combo box, and paints
 * the image of that selected item. SetValue writes the index into that combo box, GetValue reads
 * it back, and GetFormattedValue turns the selection into an Image for the base image cell to
 * draw. For editing, InitializeEditingControl refills the grid's shared ImageComboEditor from the
 * same ImageList and copies the selection into it. While the cell is in edit mode,
 * OnEditorSelectedIndexChanged copies the editor's selection back into the private combo box.
 */
using System;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using System.Drawing;

namespace ImageComboGrid
{
    /// <summary>
    /// DataGridViewComboBoxCell as REX control
    /// </summary>
    class ImageComboCell : DataGridViewImageCell
    {
        /// <summary>
        /// Its SelectedIndex is the cell's stored value, and its ImageList is reused by Clone and
        /// by the editing control.
        /// </summary>
        private REXImageComboBox comboBox;

        /// <summary>
        /// Custrom class for editon style cell
        /// </summary>
        /// <param name="imageList"></param>
        public ImageComboCell(ImageList imageList)
        {
            ImageLayout = DataGridViewImageCellLayout.Normal;

            comboBox = new REXImageComboBox();
            comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            // Images of 16x16 give a 23x16 box, seven pixels wider than one image.
            comboBox.Size = new Size(imageList.ImageSize.Width + 7, imageList.ImageSize.Height);
            comboBox.ImageList = imageList;

            comboBox.ItemHeight = imageList.ImageSize.Height;
            // Item i refers to image i, so an item index and its image index are the same number.
            for (int i = 0; i < imageList.Images.Count; i++)
                comboBox.Items.Add(new REXImageComboBoxItem(i));
        }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, String errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            // The base image cell draws the formatted value, which here is the Image from
            // GetFormattedValue.
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
        }

        public override object Clone()
        {
            // Only the ImageList carries over, so the clone's combo box starts with SelectedIndex
            // -1.
            ImageComboCell cell = new ImageComboCell(comboBox.ImageList);
            return cell;
        }

        public override Type EditType
        {
            get { return typeof(EditorControls.ImageComboEditor); }
        }

        public override Type ValueType
        {
            get { return typeof(Image); }
        }

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, System.ComponentModel.TypeConverter valueTypeConverter, System.ComponentModel.TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            // The value and rowIndex arguments are ignored; the result comes only from the private
            // selection. An item's own Image wins over its ImageIndex, and null is returned when
            // nothing is selected or neither is set.
            if (comboBox.SelectedIndex != -1)
            {
                REXImageComboBoxItem item = (REXImageComboBoxItem)comboBox.Items[comboBox.SelectedIndex];
                if (item.Image != null)
                {
                    return item.Image;
                }
                if (item.ImageIndex != -1)
                {
                    return comboBox.ImageList.Images[item.ImageIndex];
                }
            }

            return null;
        }

        protected override object GetValue(int rowIndex)
        {
            // Returns an index, not an image; -1 means nothing is selected.
            return comboBox.SelectedIndex;
        }

        protected override bool SetValue(int rowIndex, object value)
        {
            // Any value that is not an int, or is -1, returns false and leaves the selection
            // unchanged.
            if (value is int && (int)value != -1)
            {
                comboBox.SelectedIndex = (int)value;
                // The base cell is given the combo item object rather than the index.
                return base.SetValue(rowIndex, comboBox.Items[(int)value]);
            }

            return false;
        }

        public override object DefaultNewRowValue
        {
            // A new row starts with -1, so it shows no image until a choice is made.
            get { return -1; }
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);

            EditorControls.ImageComboEditor DAX = (EditorControls.ImageComboEditor)DataGridView.EditingControl;
            // Removed while the shared editing control is refilled and set to this cell's
            // selection, so that clearing it does not reset the cell, and attached again at the end.
            DAX.SelectedIndexChanged -= OnEditorSelectedIndexChanged;

            // Items are cleared and rebuilt one per image, in the same order as the private combo
            // box, so that the index copied later points at the same image.
            DAX.Items.Clear();
            DAX.ImageList = comboBox.ImageList;
            for (int i = 0; i < DAX.ImageList.Images.Count; i++)
                DAX.Items.Add(new REXImageComboBoxItem(i));

            DAX.ImageList = comboBox.ImageList;
            // Matches the private combo box, where one item is one image high.
            DAX.ItemHeight = comboBox.ImageList.ImageSize.Height;

            // A -1 selection leaves the editor empty.
            DAX.SelectedIndex = comboBox.SelectedIndex;
            DAX.SelectedIndexChanged += OnEditorSelectedIndexChanged;
        }

        private void OnEditorSelectedIndexChanged(object sender, EventArgs e)
        {
           // The shared editor can raise this event for other reasons, so values are written back
           // only while this cell is being edited.
           if (IsInEditMode)
            {
                EditorControls.ImageComboEditor DAX = (EditorControls.ImageComboEditor)DataGridView.EditingControl;
                // After this, GetValue and GetFormattedValue reflect the new choice.
                comboBox.SelectedIndex = DAX.SelectedIndex;
            }
        }
    }
}
