/*
 * Modal dialog that shows a family name and a type name above a property grid of mounting
 * parameters. LoadDialog is the entry point: it fills the two text boxes, binds a MountParamEditor
 * (editable) or a MountParamsCommand (not editable) to the grid, loads the values for the family
 * and type, and then shows the form over the extension's window. The caller's list is replaced
 * only when the dialog ends with OK and the editor holds parameters.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;

using REX.Common;
using REX.Common.Revit;
using REX.Common.Revit.Concrete;
using REX.DReinfColumn.Resources.Strings;
using ColumnReinforcement.Calculation;
using ParameterEditing;
using PropertyGridExtensions;
using App.MountParams;
using ColumnMounts;

namespace REX.DReinfColumn.Resources.Dialogs
{
    public class MountingPartsDlg : REXExtensionForm
	{
		/// <summary>
		/// Recreated on every LoadDialog call and bound to propertyGrid; only a MountParamEditor
		/// result can flow back to the caller.
		/// </summary>
		private ParameterEditor m_customPropertyTool;
        private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button bCancel;
		private System.Windows.Forms.Button bOK;
		private System.Windows.Forms.GroupBox groupBox1;
		private CustomPropertyGrid propertyGrid;
		private System.Windows.Forms.Label lFamily;
		private System.Windows.Forms.Label lType;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.TextBox ebType;
		private System.Windows.Forms.TextBox ebFamily;

		#region Constructors

        public MountingPartsDlg(REXExtension ext)
            : base(ext)
		{
			InitializeComponent();
            this.Icon = ThisExtension.ThisApplication.Context.System.Resources.EngineIcon();            
			// Passes the two Texts strings to the grid as its tool tips.
			propertyGrid.SetToolTips(Texts.MountAlphabetic(), Texts.MountCategorized());
        }

		#endregion

		#region Methods

        //convenience
        ColumnReinforcementExtension ThisExt { get { return (ColumnReinforcementExtension)ThisExtension; } }
        public void LoadDialog(bool editable, string family, string type, ref List<MountParam> instParams)
        {
            ebFamily.Text = family;
            ebType.Text = type;
            if (editable)
                m_customPropertyTool = new MountParamEditor(propertyGrid, ThisExt, instParams);
            else
                m_customPropertyTool = new MountParamsCommand(propertyGrid, ThisExt);

            m_customPropertyTool.SetParameterValue(family, type);

            if (this.ShowDialog(ThisExtension.GetWindowForParent()) == DialogResult.OK)
            {
                //return new parameters
                MountParamEditor mp = m_customPropertyTool as MountParamEditor;
                // Example: a non-editable load gives a MountParamsCommand, so the cast yields null
                // and instParams keeps its reference; an editor with zero parameters also leaves
                // it unchanged.
                if (mp != null && mp.MountParams.Count > 0) //something happened
                    instParams = mp.MountParams;
            }
        }
		#endregion
		/// <summary>
		/// bOK already carries DialogResult.OK from the designer; the handler sets it again and
		/// closes the form.
		/// </summary>
		private void bOK_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			Close();
		}

		private void bCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			Close();
		}
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #region Designer created stuff        
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MountingPartsDlg));
            this.bCancel = new System.Windows.Forms.Button();
            this.bOK = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.propertyGrid = new CustomPropertyGrid();
            this.lFamily = new System.Windows.Forms.Label();
            this.lType = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.ebType = new System.Windows.Forms.TextBox();
            this.ebFamily = new System.Windows.Forms.TextBox();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // bCancel
            // 
            this.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.bCancel, "bCancel");
            this.bCancel.Name = "bCancel";
            this.bCancel.UseVisualStyleBackColor = true;
            this.bCancel.Click += new System.EventHandler(this.bCancel_Click);
            // 
            // bOK
            // 
            this.bOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.bOK, "bOK");
            this.bOK.Name = "bOK";
            this.bOK.UseVisualStyleBackColor = true;
            this.bOK.Click += new System.EventHandler(this.bOK_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.propertyGrid);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // propertyGrid
            // 
            resources.ApplyResources(this.propertyGrid, "propertyGrid");
            this.propertyGrid.Name = "propertyGrid";
            // 
            // lFamily
            // 
            resources.ApplyResources(this.lFamily, "lFamily");
            this.lFamily.Name = "lFamily";
            // 
            // lType
            // 
            resources.ApplyResources(this.lType, "lType");
            this.lType.Name = "lType";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.ebType);
            this.groupBox2.Controls.Add(this.ebFamily);
            this.groupBox2.Controls.Add(this.lFamily);
            this.groupBox2.Controls.Add(this.lType);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // ebType
            // 
            resources.ApplyResources(this.ebType, "ebType");
            this.ebType.Name = "ebType";
            // 
            // ebFamily
            // 
            resources.ApplyResources(this.ebFamily, "ebFamily");
            this.ebFamily.Name = "ebFamily";
            // 
            // MountingPartsDlg
            // 
            this.AcceptButton = this.bOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.bCancel;
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.bOK);
            this.Controls.Add(this.bCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MountingPartsDlg";
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);

        }
		#endregion
    }
}
