using System;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.REX.Common;
using REX.Common;

namespace REX.DReinfBeam.Resources.Dialogs
{
    /// <summary>
    /// The main window of the beam extension: the framework puts the input pages into MainPanel;
    /// the buttons run the extension, cancel or close it, and the links open help and about.
    /// </summary>
    public class MainForm : REXExtensionForm
    {
        private Button OKButton;
        private Button ButtonCancel;
        private Button btnClose;
        private LinkLabel lblHelp;
        private LinkLabel lblAbout;
        private Panel panel1;
        private Panel MainPanel;

        /// <summary>
        /// Leaves every control unset, so only the constructor taking an extension gives a usable
        /// form.
        /// </summary>
        public MainForm()
        {
        }

        public MainForm(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes the layout of the dialog.
        /// </summary>
        public void SetLayout()
        {
            ThisExtension.System.SetCaption();
        }

        /// <summary>
        /// Redraws the dialog state: the run button is offered only while the extension is not
        /// busy.
        /// </summary>
        public void SetDialog()
        {
            BeamReinforcement.BeamReinforcementExtension extension = ThisExtension as BeamReinforcement.BeamReinforcementExtension;
            OKButton.Enabled = extension == null || !extension.IsBusy();
        }

        /// <summary>
        /// The form holds no data of its own: the pages write theirs in OnSetData.
        /// </summary>
        public void SetData()
        {
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // If the form is modal, setting DialogResult also closes it, so FormClosing runs
            // afterwards and sends a Close command of its own.
            DialogResult = DialogResult.OK;
            REXCommand com = new REXCommand(REXCommandType.Run);
            ThisExtension.Command(ref com);
        }

        private void MainForm_Closing(object sender, FormClosingEventArgs e)
        {
            // The Close command's result decides whether the form may close. Sent without the
            // keep-open flag, an allowed close lets the form end with the answer it has (OK after
            // a run): the start counts only OK as done.
            REXCommand com = new REXCommand(REXCommandType.Close);
            com.CommandObject = false;
            object result = ThisExtension.Command(ref com);
            e.Cancel = !(result is bool && (bool)result);
        }

        private void ButtonClose_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            REXCommand com = new REXCommand(REXCommandType.Close);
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

        private void InitializeComponent()
        {
            OKButton = new Button();
            ButtonCancel = new Button();
            btnClose = new Button();
            lblHelp = new LinkLabel();
            lblAbout = new LinkLabel();
            panel1 = new Panel();
            MainPanel = new Panel();
            panel1.SuspendLayout();
            SuspendLayout();

            OKButton.Name = "ButtonApply";
            OKButton.Text = "OK";
            OKButton.Size = new Size(75, 23);
            OKButton.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            OKButton.Location = new Point(536, 8);
            OKButton.UseVisualStyleBackColor = true;
            OKButton.Click += new EventHandler(OKButton_Click);

            ButtonCancel.Name = "ButtonCancel";
            ButtonCancel.Text = "Cancel";
            ButtonCancel.Size = new Size(75, 23);
            ButtonCancel.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            ButtonCancel.Location = new Point(617, 8);
            ButtonCancel.DialogResult = DialogResult.Cancel;
            ButtonCancel.UseVisualStyleBackColor = true;

            btnClose.Name = "ButtonClose";
            btnClose.Text = "Close";
            btnClose.Size = new Size(75, 23);
            btnClose.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            btnClose.Location = new Point(698, 8);
            btnClose.UseVisualStyleBackColor = true;
            btnClose.Click += new EventHandler(ButtonClose_Click);

            lblHelp.Name = "Help";
            lblHelp.Text = "Help";
            lblHelp.AutoSize = true;
            lblHelp.Location = new Point(12, 13);
            lblHelp.TabStop = true;
            lblHelp.LinkClicked += new LinkLabelLinkClickedEventHandler(lblHelp_LinkClicked);

            lblAbout.Name = "About";
            lblAbout.Text = "About";
            lblAbout.AutoSize = true;
            lblAbout.Location = new Point(60, 13);
            lblAbout.TabStop = true;
            lblAbout.LinkClicked += new LinkLabelLinkClickedEventHandler(lblAbout_LinkClicked);

            panel1.Name = "Buttons";
            panel1.Dock = DockStyle.Bottom;
            panel1.Height = 39;
            panel1.Controls.Add(lblAbout);
            panel1.Controls.Add(lblHelp);
            panel1.Controls.Add(btnClose);
            panel1.Controls.Add(OKButton);
            panel1.Controls.Add(ButtonCancel);

            MainPanel.Name = "MainPanel";
            MainPanel.Dock = DockStyle.Fill;

            AcceptButton = OKButton;
            CancelButton = ButtonCancel;
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(784, 561);
            Controls.Add(MainPanel);
            Controls.Add(panel1);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "MainForm";
            FormClosing += new FormClosingEventHandler(MainForm_Closing);
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ResumeLayout(false);
        }
    }
}
