using System.Globalization;
using System.Windows.Forms;

using REX.Common;

namespace REX.DReinfBeam.Resources.Dialogs
{
    /// <summary>
    /// The arbitrary reinforcement page: the schedule of the bars and stirrups read from the host
    /// that are kept as they are (the design data's Calculations entries, built by
    /// BuildResults): mark, member, bar type, shape, diameter, quantity and weight. Only the mark
    /// can be edited; SetData writes it back.
    /// </summary>
    public class UserControlArbitrary : REXExtensionControl
    {
        private DataGridView dgvArbitrary;
        private DataGridViewTextBoxColumn colMark;
        private DataGridViewTextBoxColumn colMember;
        private DataGridViewTextBoxColumn colBarType;
        private DataGridViewTextBoxColumn colShape;
        private DataGridViewTextBoxColumn colDiameter;
        private DataGridViewTextBoxColumn colQuantity;
        private DataGridViewTextBoxColumn colWeight;

        public UserControlArbitrary(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        /// <summary>
        /// The grid takes the whole page.
        /// </summary>
        public void SetLayout()
        {
            dgvArbitrary.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Fills the grid from the schedule; clearing first keeps repeated calls from stacking
        /// rows.
        /// </summary>
        public void SetDialog()
        {
            BeamDesign.BeamDesignData data = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData();
            dgvArbitrary.Rows.Clear();
            foreach (BeamDesign.BeamDesignData.Descriptor entry in data.Calculations.Entries)
            {
                dgvArbitrary.Rows.Add(entry.Value, entry.Label, entry.Category, entry.Key,
                    ThisExtension.Units.FormatDisplayValue("UC_SectionDim", entry.Scale),
                    entry.Priority.ToString(CultureInfo.CurrentCulture),
                    entry.Weight.ToString(CultureInfo.CurrentCulture));
            }
        }

        /// <summary>
        /// Writes the edited marks back; rows and entries are in the same order.
        /// </summary>
        public void SetData()
        {
            BeamDesign.BeamDesignData data = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData();
            dgvArbitrary.EndEdit();
            for (int i = 0; i < dgvArbitrary.Rows.Count && i < data.Calculations.Entries.Count; i++)
            {
                object mark = dgvArbitrary.Rows[i].Cells[0].Value;
                data.Calculations.Entries[i].Value = mark == null ? "" : mark.ToString();
            }
        }

        private static DataGridViewTextBoxColumn NewColumn(string name, bool readOnly)
        {
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = name;
            column.HeaderText = name;
            column.ReadOnly = readOnly;
            column.SortMode = DataGridViewColumnSortMode.NotSortable;
            return column;
        }

        private void InitializeComponent()
        {
            dgvArbitrary = new DataGridView();
            colMark = NewColumn("Mark", false);
            colMember = NewColumn("Member", true);
            colBarType = NewColumn("Bar", true);
            colShape = NewColumn("Shape", true);
            colDiameter = NewColumn("Diameter", true);
            colQuantity = NewColumn("Quantity", true);
            colWeight = NewColumn("Weight", true);
            ((System.ComponentModel.ISupportInitialize)dgvArbitrary).BeginInit();
            SuspendLayout();
            dgvArbitrary.Name = "dgvArbitrary";
            dgvArbitrary.AllowUserToAddRows = false;
            dgvArbitrary.AllowUserToDeleteRows = false;
            dgvArbitrary.RowHeadersVisible = false;
            dgvArbitrary.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dgvArbitrary.Dock = DockStyle.Fill;
            dgvArbitrary.Columns.AddRange(new DataGridViewColumn[] { colMark, colMember, colBarType, colShape, colDiameter, colQuantity, colWeight });
            Controls.Add(dgvArbitrary);
            Name = "UserControlArbitrary";
            ((System.ComponentModel.ISupportInitialize)dgvArbitrary).EndInit();
            ResumeLayout(false);
        }
    }
}
