using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;

using REX.Common;

namespace BeamReinforcement
{
    /// <summary>
    /// The torsion page (rectangular sections only): a table of positions along the beam and
    /// the torsion moment at each, typed in or imported from a text file of "position;moment"
    /// lines (ImportFromFile). The table is kept by the page; SaveData keeps the edited rows and
    /// LoadData shows them again.
    /// </summary>
    internal class TorsionControl : REXExtensionControl
    {
        private readonly List<KeyValuePair<double, double>> values = new List<KeyValuePair<double, double>>();
        private DataGridView grid;
        private Label lblSource;

        public TorsionControl(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        public void SetControlsEnabled(bool enabled)
        {
            grid.Enabled = enabled;
        }

        public void LoadData()
        {
            RefreshView();
        }

        /// <summary>
        /// Keeps the rows whose position and moment both parse as numbers.
        /// </summary>
        public void SaveData()
        {
            grid.EndEdit();
            values.Clear();
            foreach (DataGridViewRow row in grid.Rows)
            {
                if (row.IsNewRow)
                    continue;
                double position, moment;
                if (TryParse(row.Cells[0].Value, out position) && TryParse(row.Cells[1].Value, out moment))
                    values.Add(new KeyValuePair<double, double>(position, moment));
            }
        }

        public void RefreshView()
        {
            grid.Rows.Clear();
            foreach (KeyValuePair<double, double> value in values)
                grid.Rows.Add(value.Key.ToString(CultureInfo.CurrentCulture), value.Value.ToString(CultureInfo.CurrentCulture));
        }

        /// <summary>
        /// Reads "position;moment" lines (a comma or a tab also separates); lines that do not
        /// hold two numbers are skipped. The rows replace the table.
        /// </summary>
        public void ImportData(string contents, string fileName)
        {
            values.Clear();
            string[] lines = contents.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string line in lines)
            {
                string[] parts = line.Split(new char[] { ';', ',', '\t' });
                double position, moment;
                if (parts.Length >= 2 && TryParse(parts[0], out position) && TryParse(parts[1], out moment))
                    values.Add(new KeyValuePair<double, double>(position, moment));
            }
            lblSource.Text = fileName;
            RefreshView();
        }

        private static bool TryParse(object value, out double result)
        {
            result = 0.0;
            if (value == null)
                return false;
            string text = value.ToString().Trim();
            return double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out result)
                || double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out result);
        }

        private void InitializeComponent()
        {
            grid = new DataGridView();
            lblSource = new Label();
            ((System.ComponentModel.ISupportInitialize)grid).BeginInit();
            SuspendLayout();
            lblSource.Dock = DockStyle.Top;
            lblSource.Height = 20;
            lblSource.Name = "lblSource";
            grid.Name = "grid";
            grid.Dock = DockStyle.Fill;
            grid.RowHeadersVisible = false;
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            grid.Columns.Add("Position", "x");
            grid.Columns.Add("Moment", "T");
            Controls.Add(grid);
            Controls.Add(lblSource);
            Name = "TorsionControl";
            ((System.ComponentModel.ISupportInitialize)grid).EndInit();
            ResumeLayout(false);
        }
    }
}
