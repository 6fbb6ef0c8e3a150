using System.Globalization;
using System.Windows.Forms;

using REX.Common;

namespace BeamReinforcement
{
    /// <summary>
    /// The calculation page (BIM host with a user interface): the span geometry of the beam as it
    /// goes to the calculation, one row per span with its length and the support widths at its
    /// ends. The span lengths can be edited; CommitInput ends an edit in progress and SaveData
    /// writes the lengths back to the geometry.
    /// </summary>
    internal class CalculationControl : REXExtensionControl
    {
        private DataGridView grid;

        public CalculationControl(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        public void SetupLayout()
        {
            grid.Dock = DockStyle.Fill;
        }

        public void LoadData()
        {
            REX.DReinfBeam.DataGeometry geometry = ((BeamReinforcementExtension)ThisExtension).GetBeamData().SpanGeometry;
            grid.Rows.Clear();
            for (int span = 0; span < geometry.GeomNumberSpan && geometry.GeomSpan != null && span < geometry.GeomSpan.Length; span++)
            {
                double left = geometry.GeomSupp != null && span < geometry.GeomSupp.Length ? geometry.GeomSupp[span] : 0.0;
                double right = geometry.GeomSupp != null && span + 1 < geometry.GeomSupp.Length ? geometry.GeomSupp[span + 1] : 0.0;
                grid.Rows.Add((span + 1).ToString(CultureInfo.CurrentCulture),
                    geometry.GeomSpan[span].ToString(CultureInfo.CurrentCulture),
                    left.ToString(CultureInfo.CurrentCulture),
                    right.ToString(CultureInfo.CurrentCulture));
            }
        }

        public void CommitInput()
        {
            grid.EndEdit();
        }

        /// <summary>
        /// Writes back the span lengths that parse as positive numbers; other cells leave the
        /// geometry unchanged.
        /// </summary>
        public void SaveData()
        {
            CommitInput();
            REX.DReinfBeam.DataGeometry geometry = ((BeamReinforcementExtension)ThisExtension).GetBeamData().SpanGeometry;
            for (int row = 0; row < grid.Rows.Count && geometry.GeomSpan != null && row < geometry.GeomSpan.Length; row++)
            {
                object cell = grid.Rows[row].Cells[1].Value;
                double length;
                if (cell != null && double.TryParse(cell.ToString(), NumberStyles.Float, CultureInfo.CurrentCulture, out length) && length > 0.0)
                    geometry.GeomSpan[row] = length;
            }
        }

        private void InitializeComponent()
        {
            grid = new DataGridView();
            ((System.ComponentModel.ISupportInitialize)grid).BeginInit();
            SuspendLayout();
            grid.Name = "grid";
            grid.Dock = DockStyle.Fill;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            grid.RowHeadersVisible = false;
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            grid.Columns.Add("Span", "Span");
            grid.Columns.Add("Length", "L");
            grid.Columns.Add("LeftSupport", "b1");
            grid.Columns.Add("RightSupport", "b2");
            grid.Columns[0].ReadOnly = true;
            grid.Columns[2].ReadOnly = true;
            grid.Columns[3].ReadOnly = true;
            Controls.Add(grid);
            Name = "CalculationControl";
            ((System.ComponentModel.ISupportInitialize)grid).EndInit();
            ResumeLayout(false);
        }
    }
}
