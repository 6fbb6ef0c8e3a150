/*
 * Read-only grid view of the extension's result rows, one grid row per entry of ResultSet.Rows.
 * SetLayout applies the extension's labels to this control through ControlUtilities, and SetDialog
 * rebuilds the grid from fresh extension data on each call. Cells are filled by position, so the
 * column order set in InitializeComponent (type, style, material, shape, diameter, quantity,
 * spacing) must match the indices 0 to 6 used in SetDialog.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using REX.Common;
using REX.Common.Revit;
using REX.DReinfColumn.Resources.Strings;
using ColumnReinforcement.Calculation;
using ReinforcedColumn;
using ControlHelpers;

namespace REX.DReinfColumn.Resources.Dialogs
{
	/// <summary>
	/// Summary description for UserControlArbitrary.
	/// </summary>
	public class UserControlArbitrary : REXExtensionControl
	{
		#region Fields
        /// <summary>
        /// Refreshed from the extension on every SetDialog call; nothing else here reads it.
        /// </summary>
        private ColumnReinforcementData m_options;
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.DataGridView dgvArbitrary;
		private System.Windows.Forms.Label lblLayoutRuleSingle;
		private System.Windows.Forms.Label lblLayoutRuleFixedNumber;
		private System.Windows.Forms.Label lblLayoutRuleMaximumSpacing;
		private System.Windows.Forms.Label lblLayoutRuleNumberWithSpacing;
		private System.Windows.Forms.Label lblLayoutRuleMinimumClearSpacing;

        private System.Windows.Forms.DataGridViewTextBoxColumn colReinfType;
        private System.Windows.Forms.DataGridViewTextBoxColumn colStyle;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMaterial;
        private System.Windows.Forms.DataGridViewTextBoxColumn colShape;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDiameter;
        private System.Windows.Forms.DataGridViewTextBoxColumn colQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSpacing;        
		#endregion
		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Ext"></param>
		public UserControlArbitrary(REXExtension Ext) 
			: base(Ext)
		{
			// This call is required by the Win Forms Designer.
			InitializeComponent();
		}
		#endregion
		#region Methods
		/// <summary>
		/// Initialized UC layout.
		/// </summary>
		public void SetLayout()
		{
            ColumnReinforcementExtension x = (ColumnReinforcementExtension)ThisExtension;
            ControlUtilities.ApplyUserControlLabels(x, this);
		}
        /// <summary>
        /// Fills UC controls.
        /// </summary>
        public void SetDialog()
        {
            ColumnReinforcementExtension x = (ColumnReinforcementExtension)ThisExtension;
            m_options = x.GetExtensionData();

            // Clearing first keeps the loop index i equal to the index of the row just added,
            // since the grid allows no user-added rows.
            dgvArbitrary.Rows.Clear();
            for (int i = 0; i < m_options.ResultSet.Rows.Count; i++)
            {
                // spac holds RowDiameter and dim holds RowLength; both stay in base units until
                // converted for display.
                double spac = m_options.ResultSet.Rows[i].RowDiameter;
                double dim = m_options.ResultSet.Rows[i].RowLength;

                dgvArbitrary.Rows.Add(); 
                dgvArbitrary.Rows[i].Cells[0].Value = m_options.ResultSet.Rows[i].RowId;
                dgvArbitrary.Rows[i].Cells[1].Value = m_options.ResultSet.Rows[i].RowSource;
                dgvArbitrary.Rows[i].Cells[2].Value = m_options.ResultSet.Rows[i].RowGroup;
                dgvArbitrary.Rows[i].Cells[3].Value = m_options.ResultSet.Rows[i].RowName;
                // Converted from base units to display text under the Dimensions_SectionDiam unit
                // setting.
                dgvArbitrary.Rows[i].Cells[4].Value = x.Units.DisplayTextFromBase(spac, REXUnits.EnumUnits.Dimensions_SectionDiam, true);

                dgvArbitrary.Rows[i].Cells[5].Value
                    = m_options.ResultSet.Rows[i].RowCount.ToString();               

                // Column 6 is filled only for rows with a count above one; for example, RowCount 1
                // leaves the spacing cell empty, while RowCount 4 shows RowLength in
                // Dimensions_SectionDim units.
                if (m_options.ResultSet.Rows[i].RowCount > 1)
                {
                    dgvArbitrary.Rows[i].Cells[6].Value
                        = x.Units.DisplayTextFromBase(dim, REXUnits.EnumUnits.Dimensions_SectionDim, true);
                }
            }
        }
        /// <summary>
        /// Reads UC controls data.
        /// </summary>
        public void SetData()
        {
        }

		#endregion
		#region CoponentModels
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlArbitrary));
            this.dgvArbitrary = new System.Windows.Forms.DataGridView();
            this.lblLayoutRuleSingle = new System.Windows.Forms.Label();
            this.lblLayoutRuleFixedNumber = new System.Windows.Forms.Label();
            this.lblLayoutRuleMaximumSpacing = new System.Windows.Forms.Label();
            this.lblLayoutRuleNumberWithSpacing = new System.Windows.Forms.Label();
            this.lblLayoutRuleMinimumClearSpacing = new System.Windows.Forms.Label();
            this.colReinfType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colStyle = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMaterial = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colShape = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDiameter = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSpacing = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvArbitrary)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvArbitrary
            // 
            this.dgvArbitrary.AllowUserToAddRows = false;
            this.dgvArbitrary.AllowUserToDeleteRows = false;
            this.dgvArbitrary.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvArbitrary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvArbitrary.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colReinfType,
            this.colStyle,
            this.colMaterial,
            this.colShape,
            this.colDiameter,
            this.colQuantity,
            this.colSpacing});
            resources.ApplyResources(this.dgvArbitrary, "dgvArbitrary");
            this.dgvArbitrary.Name = "dgvArbitrary";
            this.dgvArbitrary.ReadOnly = true;
            // 
            // lblLayoutRuleSingle
            // 
            resources.ApplyResources(this.lblLayoutRuleSingle, "lblLayoutRuleSingle");
            this.lblLayoutRuleSingle.Name = "lblLayoutRuleSingle";
            // 
            // lblLayoutRuleFixedNumber
            // 
            resources.ApplyResources(this.lblLayoutRuleFixedNumber, "lblLayoutRuleFixedNumber");
            this.lblLayoutRuleFixedNumber.Name = "lblLayoutRuleFixedNumber";
            // 
            // lblLayoutRuleMaximumSpacing
            // 
            resources.ApplyResources(this.lblLayoutRuleMaximumSpacing, "lblLayoutRuleMaximumSpacing");
            this.lblLayoutRuleMaximumSpacing.Name = "lblLayoutRuleMaximumSpacing";
            // 
            // lblLayoutRuleNumberWithSpacing
            // 
            resources.ApplyResources(this.lblLayoutRuleNumberWithSpacing, "lblLayoutRuleNumberWithSpacing");
            this.lblLayoutRuleNumberWithSpacing.Name = "lblLayoutRuleNumberWithSpacing";
            // 
            // lblLayoutRuleMinimumClearSpacing
            // 
            resources.ApplyResources(this.lblLayoutRuleMinimumClearSpacing, "lblLayoutRuleMinimumClearSpacing");
            this.lblLayoutRuleMinimumClearSpacing.Name = "lblLayoutRuleMinimumClearSpacing";
            // 
            // colReinfType
            // 
            resources.ApplyResources(this.colReinfType, "colReinfType");
            this.colReinfType.Name = "colReinfType";
            this.colReinfType.ReadOnly = true;
            // 
            // colStyle
            // 
            resources.ApplyResources(this.colStyle, "colStyle");
            this.colStyle.Name = "colStyle";
            this.colStyle.ReadOnly = true;
            // 
            // colMaterial
            // 
            resources.ApplyResources(this.colMaterial, "colMaterial");
            this.colMaterial.Name = "colMaterial";
            this.colMaterial.ReadOnly = true;
            // 
            // colShape
            // 
            resources.ApplyResources(this.colShape, "colShape");
            this.colShape.Name = "colShape";
            this.colShape.ReadOnly = true;
            // 
            // colDiameter
            // 
            resources.ApplyResources(this.colDiameter, "colDiameter");
            this.colDiameter.Name = "colDiameter";
            this.colDiameter.ReadOnly = true;
            // 
            // colQuantity
            // 
            resources.ApplyResources(this.colQuantity, "colQuantity");
            this.colQuantity.Name = "colQuantity";
            this.colQuantity.ReadOnly = true;
            // 
            // colSpacing
            // 
            resources.ApplyResources(this.colSpacing, "colSpacing");
            this.colSpacing.Name = "colSpacing";
            this.colSpacing.ReadOnly = true;
            // 
            // UserControlArbitrary
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvArbitrary);
            this.Controls.Add(this.lblLayoutRuleMinimumClearSpacing);
            this.Controls.Add(this.lblLayoutRuleNumberWithSpacing);
            this.Controls.Add(this.lblLayoutRuleMaximumSpacing);
            this.Controls.Add(this.lblLayoutRuleFixedNumber);
            this.Controls.Add(this.lblLayoutRuleSingle);
            this.Name = "UserControlArbitrary";
            ((System.ComponentModel.ISupportInitialize)(this.dgvArbitrary)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
