/*
 * Main dialog of the column reinforcement extension: a fixed-size window whose bottom panel holds
 * Apply, Cancel, Close, Help and About plus one check box, with MainPanel above it. Each button
 * and link handler here wraps its action in a REXCommand passed to ThisExtension.Command, so the
 * extension decides what Run, Close, Help and About do. SetDialog copies HasExtraData from the
 * extension data into the check box and SetData copies it back, both only when the host product is
 * Revit; elsewhere the box is hidden. Toggling the box tells the extension to enable or disable
 * its controls.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Autodesk.REX.Common;
using REX.Common;
using REX.DReinfColumn.Resources.Strings;
using REX.Common.Revit;
using ColumnReinforcement.Calculation;
using ReinforcedColumn;

namespace REX.DReinfColumn.Resources.Dialogs
{
	/// <summary>
	/// Form for user initializing.
	/// </summary>
	public class MainForm : REXExtensionForm
	{
		private System.Windows.Forms.Button OKButton;
		private System.Windows.Forms.Button ButtonCancel;
        private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.LinkLabel lblHelp;
        private System.Windows.Forms.LinkLabel lblAbout;
        private System.Windows.Forms.Panel MainPanel;
        /// <summary>
        /// In Revit its state mirrors ColumnReinforcementData.HasExtraData; while it is checked,
        /// the extension is told to disable its controls.
        /// </summary>
        private System.Windows.Forms.CheckBox chkDontGenReinf;
		#region Constructors
		/// <summary>
		/// Builds no controls, since only the extension constructor calls InitializeComponent.
		/// </summary>
		public MainForm()
		{
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Ext">REXExtension base on main of dialog.</param>
		public MainForm(REXExtension Ext)
			: base(Ext)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion
		/// <summary>
		/// Initializes the layout of the dialog.
		/// </summary>
		public void SetLayout()
		{
			ThisExtension.System.SetCaption();
		}
		/// <summary>
		/// Redraws the dialog data.
		/// </summary>
		public void SetDialog()
		{
			ColumnReinforcementExtension x = (ColumnReinforcementExtension)ThisExtension;
            ColumnReinforcementData opts = x.GetExtensionData();

            // Outside Revit the box stays hidden, so its state is neither shown here nor written
            // back by SetData.
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.Revit)
            {
                this.chkDontGenReinf.Visible = true;
                this.chkDontGenReinf.Checked = opts.HasExtraData;
            }
            else
                this.chkDontGenReinf.Visible = false;
		}
		/// <summary>
		/// Fills controls data.
		/// </summary>
		public void SetData()
		{
			ColumnReinforcementExtension x = (ColumnReinforcementExtension)ThisExtension;
            ColumnReinforcementData opts = x.GetExtensionData();

            if (ThisApplication.Context2.Product.Type == REXInterfaceType.Revit)
            {
                // Written only for Revit, matching SetDialog, so other hosts keep HasExtraData as
                // it was.
                opts.HasExtraData = this.chkDontGenReinf.Checked;
            }
		}
		#region Events
		/// <summary>
		/// Handler for click on apply button, runs the extension.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OKButton_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
			REXCommand com = new REXCommand(REXCommandType.Run);
			ThisExtension.Command(ref com);
		}
		/// <summary>
		/// Handler for form closing reset is open property for dialog.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void MainForm_Closing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			REXCommand com = new REXCommand(REXCommandType.Close);
			com.CommandObject = true;
			// The extension's answer, cast to bool, decides the close: true lets the form close,
			// false sets e.Cancel and keeps it open.
			if ((bool)ThisExtension.Command(ref com))
			{
				e.Cancel = false;
			}
			else
			{
				e.Cancel = true;
			}
		}
		#endregion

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
        /// <summary>
        /// AcceptButton makes Enter act as Apply, and CancelButton makes Esc act as ButtonCancel,
        /// which has no Click handler and only sets DialogResult.Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.OKButton = new System.Windows.Forms.Button();
            this.ButtonCancel = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.chkDontGenReinf = new System.Windows.Forms.CheckBox();
            this.lblAbout = new System.Windows.Forms.LinkLabel();
            this.lblHelp = new System.Windows.Forms.LinkLabel();
            this.btnClose = new System.Windows.Forms.Button();
            this.MainPanel = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // OKButton
            // 
            resources.ApplyResources(this.OKButton, "ButtonApply");
            this.OKButton.Name = "ButtonApply";
            this.OKButton.UseVisualStyleBackColor = true;
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
            // 
            // ButtonCancel
            // 
            resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
            this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.UseVisualStyleBackColor = true;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkDontGenReinf);
            this.panel1.Controls.Add(this.lblAbout);
            this.panel1.Controls.Add(this.lblHelp);
            this.panel1.Controls.Add(this.btnClose);
            this.panel1.Controls.Add(this.OKButton);
            this.panel1.Controls.Add(this.ButtonCancel);
            resources.ApplyResources(this.panel1, "Buttons");
            this.panel1.Name = "Buttons";
            // 
            // chkDontGenReinf
            // 
            resources.ApplyResources(this.chkDontGenReinf, "chkDontGenReinf");
            this.chkDontGenReinf.Name = "chkDontGenReinf";
            this.chkDontGenReinf.UseVisualStyleBackColor = true;
            this.chkDontGenReinf.CheckedChanged += new System.EventHandler(this.chkDontGenReinf_CheckedChanged);
            // 
            // lblAbout
            // 
            resources.ApplyResources(this.lblAbout, "About");
            this.lblAbout.Name = "About";
            this.lblAbout.TabStop = true;
            this.lblAbout.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lblAbout_LinkClicked);
            // 
            // lblHelp
            // 
            resources.ApplyResources(this.lblHelp, "Help");
            this.lblHelp.Name = "Help";
            this.lblHelp.TabStop = true;
            this.lblHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lblHelp_LinkClicked);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "ButtonClose");
            this.btnClose.Name = "ButtonClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.ButtonClose_Click);
            // 
            // MainPanel
            // 
            resources.ApplyResources(this.MainPanel, "MainPanel");
            this.MainPanel.Name = "MainPanel";
            // 
            // MainForm
            // 
            this.AcceptButton = this.OKButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.ButtonCancel;
            this.Controls.Add(this.MainPanel);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MainForm";
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_Closing);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
		#endregion

        private void ButtonClose_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            REXCommand com = new REXCommand(REXCommandType.Close);
            // Unlike the FormClosing handler, this sends CommandObject false and ignores the value
            // the extension returns.
            com.CommandObject = false;
            ThisExtension.Command(ref com);
        }

        private void lblHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand com = new REXCommand(REXCommandType.Help);
            ThisExtension.Command(ref com);
        }

        private void lblAbout_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand com = new REXCommand(REXCommandType.About);
            ThisExtension.Command(ref com);

        }

        private void MainForm_Load(object sender, EventArgs e)
        {

        }

        private void chkDontGenReinf_CheckedChanged(object sender, EventArgs e)
        {
            // Inverted on purpose: a checked box passes false so the extension disables its
            // controls, and unchecking passes true.
            bool isDontGenReinfChecked = !this.chkDontGenReinf.Checked;

            ColumnReinforcementExtension m_extension = (ColumnReinforcementExtension)ThisExtension;
            // A null ThisExtension casts to null and is skipped rather than dereferenced.
            if (m_extension != null)
            {
                m_extension.SetControlsEnabled(isDontGenReinfChecked);
            }
        }
	}
}
