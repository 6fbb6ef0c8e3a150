// The engine's grid column of unit values (010's mounting parts and area reinforcement tables):
// every cell is a RexGridControls.RexUnitCell edited through a DataGridEditing.GridCellEditBox.
using System.Windows.Forms;
using DataGridEditing;
using static REX.Common.REXUnits;

namespace REX.Common.Engine.Controls
{
    /// <summary>
    /// REX EditBox column for DataGridView
    /// </summary>
    public class DataGridViewREXEditBoxColumn : DataGridViewColumn
    {
        /// <summary>
        /// DataGridView column control
        /// </summary>
        /// <param name="header">Column Header Text</param>
        /// <param name="extension">extension whose units show and read the values</param>
        /// <param name="unit">unit of the values</param>
        /// <param name="max">whether the values have an upper limit</param>
        /// <param name="maxValue">upper limit, in base units</param>
        /// <param name="min">whether the values have a lower limit</param>
        /// <param name="minValue">lower limit, in base units</param>
        /// <param name="validFunction">further rule for the values, or null</param>
        /// <param name="power">decimal places shown</param>
        public DataGridViewREXEditBoxColumn(string header, REXExtension extension, EnumUnits unit, bool max, double maxValue, bool min, double minValue, DataGridREXEditBoxValidation validFunction, int power)
            : base(new RexGridControls.RexUnitCell(extension, unit, max, maxValue, min, minValue, validFunction, power))
        {
            this.HeaderText = header;
        }
    }
}
