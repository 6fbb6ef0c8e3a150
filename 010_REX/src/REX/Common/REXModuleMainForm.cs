/*
 * Each button and link turns a click into an REXCommand sent through ThisExtension.Command.
 * Closing the form also sends a CLOSE command, and the extension's answer decides whether the form
 * may close. Moving the form calls the virtual OnDialogMoved, so a derived form can keep its
 * position. Only the constructor that takes an extension builds the controls and wires these
 * handlers.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Common;

namespace REX.Common
{
    /// <summary>
    /// The main form shared by the steel-connection modules: the engine puts the pages into MainPanel; the
    /// buttons below send the engine's commands (OK, close, help, about). The extension sets the
    /// title (module name and code name) and, in the analysis program, the position. A module's
    /// MainForm derives from it and keeps the dialog position in its own data (OnDialogMoved).
    /// </summary>
    public class REXModuleMainForm : REXExtensionForm
    {
        private IContainer components;
        private Button ButtonOK;
        private Button ButtonCancel;
        private Panel Buttons;
        private Button ButtonClose;
        private LinkLabel Help;
        private LinkLabel About;
        private Panel MainPanel;

        /// <summary>
        /// This constructor neither takes an extension nor calls InitializeComponent, so every
        /// control field stays null.
        /// </summary>
        public REXModuleMainForm() { }

        public REXModuleMainForm(REXExtension Ext)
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

        /// <summary>
        /// ButtonCancel sits where ButtonClose sits but is hidden, so Close is the visible button.
        /// Close is also the form's CancelButton, so pressing Escape clicks Close.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ButtonOK = new System.Windows.Forms.Button();
            this.ButtonCancel = new System.Windows.Forms.Button();
            this.Buttons = new System.Windows.Forms.Panel();
            this.About = new System.Windows.Forms.LinkLabel();
            this.Help = new System.Windows.Forms.LinkLabel();
            this.ButtonClose = new System.Windows.Forms.Button();
            this.MainPanel = new System.Windows.Forms.Panel();
            this.Buttons.SuspendLayout();
            this.SuspendLayout();
            // 
            // ButtonOK
            // 
            this.ButtonOK.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonOK.Location = new System.Drawing.Point(392, 8);
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.Size = new System.Drawing.Size(75, 23);
            this.ButtonOK.Text = "OK";
            this.ButtonOK.UseVisualStyleBackColor = true;
            this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
            // 
            // ButtonCancel
            // 
            this.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonCancel.Location = new System.Drawing.Point(473, 8);
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.Size = new System.Drawing.Size(75, 23);
            this.ButtonCancel.Text = "Cancel";
            this.ButtonCancel.UseVisualStyleBackColor = true;
            this.ButtonCancel.Visible = false;
            // 
            // About
            // 
            this.About.AutoSize = true;
            this.About.Location = new System.Drawing.Point(56, 13);
            this.About.Name = "About";
            this.About.TabStop = true;
            this.About.Text = "About";
            this.About.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.About_Click);
            // 
            // Help
            // 
            this.Help.AutoSize = true;
            this.Help.Location = new System.Drawing.Point(8, 13);
            this.Help.Name = "Help";
            this.Help.TabStop = true;
            this.Help.Text = "Help";
            this.Help.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.Help_Click);
            // 
            // ButtonClose
            // 
            this.ButtonClose.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonClose.Location = new System.Drawing.Point(473, 8);
            this.ButtonClose.Name = "ButtonClose";
            this.ButtonClose.Size = new System.Drawing.Size(75, 23);
            this.ButtonClose.Text = "Close";
            this.ButtonClose.UseVisualStyleBackColor = true;
            this.ButtonClose.Click += new System.EventHandler(this.ButtonClose_Click);
            // 
            // Buttons
            // 
            this.Buttons.Controls.Add(this.About);
            this.Buttons.Controls.Add(this.Help);
            this.Buttons.Controls.Add(this.ButtonClose);
            this.Buttons.Controls.Add(this.ButtonCancel);
            this.Buttons.Controls.Add(this.ButtonOK);
            this.Buttons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.Buttons.Name = "Buttons";
            this.Buttons.Size = new System.Drawing.Size(556, 39);
            // 
            // MainPanel
            // 
            this.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MainPanel.Name = "MainPanel";
            // 
            // MainForm
            // 
            this.AcceptButton = this.ButtonOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.ButtonClose;
            this.ClientSize = new System.Drawing.Size(556, 560);
            this.Controls.Add(this.MainPanel);
            this.Controls.Add(this.Buttons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MainForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Move += new System.EventHandler(this.MainForm_Move);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.Buttons.ResumeLayout(false);
            this.Buttons.PerformLayout();
            this.ResumeLayout(false);
        }

        private void ButtonOK_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            REXCommand command = new REXCommand(REXCommandType.OK);
            ThisExtension.Command(ref command);
        }

        private void ButtonClose_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            REXCommand command = new REXCommand(REXCommandType.CLOSE);
            // CommandObject is false here and true in FormClosing, so the extension can tell a
            // Close click from any other way of closing the form.
            command.CommandObject = false;
            ThisExtension.Command(ref command);
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            REXCommand command = new REXCommand(REXCommandType.CLOSE);
            command.CommandObject = true;
            // The reply is unboxed to bool: true lets the form close, and false sets e.Cancel so
            // the form stays open.
            e.Cancel = !(bool)ThisExtension.Command(ref command);
        }

        private void Help_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand command = new REXCommand(REXCommandType.HELP);
            ThisExtension.Command(ref command);
        }

        private void About_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            REXCommand command = new REXCommand(REXCommandType.ABOUT);
            ThisExtension.Command(ref command);
        }

        private void MainForm_Move(object sender, EventArgs e)
        {
            OnDialogMoved();
        }

        /// <summary>The form has moved: a module keeps the position for the next run.</summary>
        protected virtual void OnDialogMoved() { }
    }
}
