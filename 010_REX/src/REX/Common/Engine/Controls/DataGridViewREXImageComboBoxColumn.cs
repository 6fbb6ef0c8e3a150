// The engine's grid column of pictures picked from a list (010's mounting parts table): every
// cell is an ImageComboGrid.ImageComboCell edited through an EditorControls.ImageComboEditor.
using System.Windows.Forms;

namespace REX.Common.Engine.Controls
{
    /// <summary>
    /// REX ImageComboBox column for DataGridView
    /// </summary>
    public class DataGridViewREXImageComboBoxColumn : DataGridViewImageColumn
    {
        /// <summary>
        /// DataGridView column control
        /// </summary>
        /// <param name="header">Column Header Text</param>
        /// <param name="imageList">the pictures a cell picks from; a cell's value is the index</param>
        public DataGridViewREXImageComboBoxColumn(string header, ImageList imageList)
        {
            this.CellTemplate = new ImageComboGrid.ImageComboCell(imageList);
            this.HeaderText = header;
        }
    }
}
