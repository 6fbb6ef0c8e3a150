/*
 * Holds the dialog's choices in two pairs of radio buttons and turns its two buttons into engine
 * commands: Apply sends one Transfer command, and Close sends Cancel, then Close. On load the
 * caption comes from the extension and the mode handler runs once, so the model group starts in
 * the state the default mode implies. Each later change of mode runs the same handler. The radio
 * fields are internal so code elsewhere in the assembly can read them.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Common;

namespace REX.DInventor2Robot.Resources.Dialogs
{
    /// <summary>
    /// The module's dialog. The mode: radioButton1 sends the frame of the active document straight from
    /// the frame-analysis add-in to the analysis program; radioButton2 goes through a file of the analysis
    /// program (saved from the mechanical CAD host, loaded elsewhere). The model: radioButton3 makes a new
    /// structure, radioButton4 updates (merges into) the open one. Apply runs the transfer (the extension's
    /// Transfer command reads the buttons); Close ends the module. The engine shows MainControl (the status bar) in MainPanel. The extension disables what the checks
    /// of the programs rule out.
    /// </summary>
    public class MainForm : REXExtensionForm
    {
        private IContainer components;
        private GroupBox groupBoxMode;
        private GroupBox groupBoxModel;
        internal RadioButton radioButton1;
        internal RadioButton radioButton2;
        internal RadioButton radioButton3;
        internal RadioButton radioButton4;
        internal Button ButtonApply;
        private Button ButtonClose;
        private Panel MainPanel;

        public MainForm() { }

        public MainForm(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.groupBoxMode = new System.Windows.Forms.GroupBox();
            this.radioButton1 = new System.Windows.Forms.RadioButton();
            this.radioButton2 = new System.Windows.Forms.RadioButton();
            this.groupBoxModel = new System.Windows.Forms.GroupBox();
            this.radioButton3 = new System.Windows.Forms.RadioButton();
            this.radioButton4 = new System.Windows.Forms.RadioButton();
            this.ButtonApply = new System.Windows.Forms.Button();
            this.ButtonClose = new System.Windows.Forms.Button();
            this.MainPanel = new System.Windows.Forms.Panel();
            this.groupBoxMode.SuspendLayout();
            this.groupBoxModel.SuspendLayout();
            this.SuspendLayout();
            // 
            // radioButton1
            // 
            this.radioButton1.AutoSize = true;
            this.radioButton1.Checked = true;
            this.radioButton1.Location = new System.Drawing.Point(12, 22);
            this.radioButton1.Name = "radioButton1";
            this.radioButton1.TabStop = true;
            this.radioButton1.Text = "Send the frame to the analysis program";
            this.radioButton1.CheckedChanged += new System.EventHandler(this.Mode_CheckedChanged);
            // 
            // radioButton2
            // 
            this.radioButton2.AutoSize = true;
            this.radioButton2.Location = new System.Drawing.Point(12, 46);
            this.radioButton2.Name = "radioButton2";
            this.radioButton2.Text = "Go through a file of the analysis program";
            this.radioButton2.CheckedChanged += new System.EventHandler(this.Mode_CheckedChanged);
            // 
            // groupBoxMode
            // 
            this.groupBoxMode.Controls.Add(this.radioButton1);
            this.groupBoxMode.Controls.Add(this.radioButton2);
            this.groupBoxMode.Location = new System.Drawing.Point(8, 8);
            this.groupBoxMode.Name = "groupBoxMode";
            this.groupBoxMode.Size = new System.Drawing.Size(330, 74);
            this.groupBoxMode.Text = "Transfer";
            // 
            // radioButton3
            // 
            this.radioButton3.AutoSize = true;
            this.radioButton3.Checked = true;
            this.radioButton3.Location = new System.Drawing.Point(12, 22);
            this.radioButton3.Name = "radioButton3";
            this.radioButton3.TabStop = true;
            this.radioButton3.Text = "New model";
            // 
            // radioButton4
            // 
            this.radioButton4.AutoSize = true;
            this.radioButton4.Location = new System.Drawing.Point(12, 46);
            this.radioButton4.Name = "radioButton4";
            this.radioButton4.Text = "Update the open model";
            // 
            // groupBoxModel
            // 
            this.groupBoxModel.Controls.Add(this.radioButton3);
            this.groupBoxModel.Controls.Add(this.radioButton4);
            this.groupBoxModel.Location = new System.Drawing.Point(8, 88);
            this.groupBoxModel.Name = "groupBoxModel";
            this.groupBoxModel.Size = new System.Drawing.Size(330, 74);
            this.groupBoxModel.Text = "Model";
            // 
            // ButtonApply
            // 
            this.ButtonApply.Location = new System.Drawing.Point(182, 172);
            this.ButtonApply.Name = "ButtonApply";
            this.ButtonApply.Size = new System.Drawing.Size(75, 23);
            this.ButtonApply.Text = "Apply";
            this.ButtonApply.UseVisualStyleBackColor = true;
            this.ButtonApply.Click += new System.EventHandler(this.ButtonApply_Click);
            // 
            // ButtonClose
            // 
            this.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonClose.Location = new System.Drawing.Point(263, 172);
            this.ButtonClose.Name = "ButtonClose";
            this.ButtonClose.Size = new System.Drawing.Size(75, 23);
            this.ButtonClose.Text = "Close";
            this.ButtonClose.UseVisualStyleBackColor = true;
            this.ButtonClose.Click += new System.EventHandler(this.ButtonClose_Click);
            // 
            // MainPanel
            // 
            this.MainPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.MainPanel.Name = "MainPanel";
            this.MainPanel.Size = new System.Drawing.Size(346, 24);
            // 
            // MainForm
            // 
            this.AcceptButton = this.ButtonApply;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.ButtonClose;
            this.ClientSize = new System.Drawing.Size(346, 228);
            this.Controls.Add(this.groupBoxMode);
            this.Controls.Add(this.groupBoxModel);
            this.Controls.Add(this.ButtonApply);
            this.Controls.Add(this.ButtonClose);
            this.Controls.Add(this.MainPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MainForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.groupBoxMode.ResumeLayout(false);
            this.groupBoxMode.PerformLayout();
            this.groupBoxModel.ResumeLayout(false);
            this.groupBoxModel.PerformLayout();
            this.ResumeLayout(false);
        }

        private void MainForm_Load(object sender, EventArgs e)
        {
            // The caption is set only when an extension is attached; otherwise the form keeps its
            // default text.
            if (ThisExtension != null)
                Text = ThisExtension.GetCaption();
            // The handler is run by hand because radioButton1 is checked in InitializeComponent
            // before its CheckedChanged handler is attached, so no event fired for that initial
            // state.
            Mode_CheckedChanged(this, EventArgs.Empty);
        }

        /// <summary>
        /// The model options matter only where the analysis program takes the frame (sending it, or
        /// loading a file); saving a file in the mechanical CAD host makes no model.
        /// </summary>
        private void Mode_CheckedChanged(object sender, EventArgs e)
        {
            // Example: radioButton2 checked while ThisProduct is Inventor gives savesFile true,
            // and the model group is disabled; radioButton1 checked, or radioButton2 in any other
            // product, leaves it enabled.
            bool savesFile = radioButton2.Checked && ThisProduct == REXInterfaceType.Inventor;
            groupBoxModel.Enabled = !savesFile;
        }

        private void ButtonApply_Click(object sender, EventArgs e)
        {
            REXCommand command = new REXCommand(REXCommandType.Transfer);
            // The command is passed by reference, so the extension may change it; its returned
            // state is not read here.
            ThisExtension.Command(ref command);
        }

        private void ButtonClose_Click(object sender, EventArgs e)
        {
            // ButtonClose is also the form's CancelButton, so Esc raises this same Click and sends
            // the same pair of commands.
            REXCommand command = new REXCommand(REXCommandType.Cancel);
            ThisExtension.Command(ref command);
            // Close gets a fresh command rather than reusing the one the extension may have
            // altered during Cancel.
            command = new REXCommand(REXCommandType.Close);
            ThisExtension.Command(ref command);
        }
    }
}
