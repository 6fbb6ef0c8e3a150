using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace REX.Common.Engine.Controls
{
    /// <summary>
    /// REX ComboBox column for DataGridView
    /// </summary>
    public class DataGridViewREXComboBoxColumn : DataGridViewComboBoxColumn
    {
        /// <summary>
        /// DataGridView column control
        /// </summary>
        public DataGridViewREXComboBoxColumn()
        {
            // Every cell in the column is created from this template, so the column shows the
            // custom combo cell.
            this.CellTemplate = new GridCells.GridComboCell();
        }

        /// <summary>
        /// DataGridView column control
        /// </summary>
        /// <param name="header">Column Header Text</param>
        public DataGridViewREXComboBoxColumn(string header)
        {
            // Same template as the parameterless constructor; only the header text is added.
            this.CellTemplate = new GridCells.GridComboCell();
            this.HeaderText = header;
        }
    }
}
