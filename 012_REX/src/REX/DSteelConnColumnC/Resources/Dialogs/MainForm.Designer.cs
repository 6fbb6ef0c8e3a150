using Autodesk.REX.Common;
using REX.Common;
using SteelColumnConnections;
using System;
using System.Windows.Forms;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
    public class MainForm : REXExtensionForm
    {
        public MainForm() { }
        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button okButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.Panel buttonsPanel;
        private System.Windows.Forms.Button reportButton;
        private System.Windows.Forms.LinkLabel helpLabel;
        private System.Windows.Forms.LinkLabel aboutLabel;
        private System.Windows.Forms.Panel mainPanel;
        private System.Windows.Forms.Button applyButton;

        public MainForm(REXExtension Ext) : base(Ext)
        {
            InitializeComponent();
            if (ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.REX_SA)
                this.applyButton.Hide();
            else
                this.aboutLabel.Visible = false;
        }

        private void Report_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.None;
            REXCommand Command = new REXCommand(REXCommandType.SHOW_REPORT);
            ThisExtension.Command(ref Command);
        }
        private void OK_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            REXCommand Command = new REXCommand(REXCommandType.OK);
            ThisExtension.Command(ref Command);
        }
        private void Cancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            REXCommand Command = new REXCommand(REXCommandType.CLOSE);
            Command.CommandObject = (object)false;
            ThisExtension.Command(ref Command);
        }
        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            REXCommand Command = new REXCommand(REXCommandType.CLOSE);
            Command.CommandObject = (object)true;
            if ((bool)ThisExtension.Command(ref Command))
                e.Cancel = false;
            else
                e.Cancel = true;
        }
        private void HelpLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand Command = new REXCommand(REXCommandType.HELP);
            ThisExtension.Command(ref Command);
        }
        private void AboutLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand Command = new REXCommand(REXCommandType.ABOUT);
            ThisExtension.Command(ref Command);
        }
        private void MainForm_Move(object sender, EventArgs e)
        {
            if (ThisApplication.Context2.Product.Type != REXInterfaceType.REX_SA)
                return;

            SteelConnectionExtension rex = (SteelConnectionExtension)ThisExtension;
            rex.GetConnectionData().Settings.DialogPosition.X = Location.X;
            rex.GetConnectionData().Settings.DialogPosition.Y = Location.Y;
            Common.Robot.Layout.RobotLayout.DialogLocation(rex.GetRobotContext().RobotApp, ref rex.GetConnectionData().Settings.DialogPosition, true);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.okButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.buttonsPanel = new System.Windows.Forms.Panel();
            this.applyButton = new System.Windows.Forms.Button();
            this.aboutLabel = new System.Windows.Forms.LinkLabel();
            this.helpLabel = new System.Windows.Forms.LinkLabel();
            this.reportButton = new System.Windows.Forms.Button();
            this.mainPanel = new System.Windows.Forms.Panel();
            this.buttonsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "ButtonOK");
            this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.okButton.Name = "ButtonOK";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.OK_Click);
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "ButtonCancel");
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Name = "ButtonCancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            // 
            // buttonsPanel
            // 
            this.buttonsPanel.Controls.Add(this.applyButton);
            this.buttonsPanel.Controls.Add(this.aboutLabel);
            this.buttonsPanel.Controls.Add(this.helpLabel);
            this.buttonsPanel.Controls.Add(this.reportButton);
            this.buttonsPanel.Controls.Add(this.cancelButton);
            this.buttonsPanel.Controls.Add(this.okButton);
            resources.ApplyResources(this.buttonsPanel, "Buttons");
            this.buttonsPanel.Name = "Buttons";
            // 
            // applyButton
            // 
            resources.ApplyResources(this.applyButton, "ButtonApply");
            this.applyButton.Name = "ButtonApply";
            this.applyButton.UseVisualStyleBackColor = true;
            this.applyButton.Click += new System.EventHandler(this.Report_Click);
            // 
            // aboutLabel
            // 
            resources.ApplyResources(this.aboutLabel, "About");
            this.aboutLabel.Name = "About";
            this.aboutLabel.TabStop = true;
            this.aboutLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.AboutLabel_LinkClicked);
            // 
            // helpLabel
            // 
            resources.ApplyResources(this.helpLabel, "Help");
            this.helpLabel.Name = "Help";
            this.helpLabel.TabStop = true;
            this.helpLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.HelpLabel_LinkClicked);
            // 
            // reportButton
            // 
            resources.ApplyResources(this.reportButton, "ButtonClose");
            this.reportButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.reportButton.Name = "ButtonClose";
            this.reportButton.UseVisualStyleBackColor = true;
            this.reportButton.Click += new System.EventHandler(this.Cancel_Click);
            // 
            // mainPanel
            // 
            resources.ApplyResources(this.mainPanel, "MainPanel");
            this.mainPanel.Name = "MainPanel";
            // 
            // MainForm
            // 
            this.AcceptButton = this.applyButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.reportButton;
            this.Controls.Add(this.mainPanel);
            this.Controls.Add(this.buttonsPanel);
            this.Name = "MainForm";
            this.Move += new System.EventHandler(this.MainForm_Move);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.buttonsPanel.ResumeLayout(false);
            this.buttonsPanel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
