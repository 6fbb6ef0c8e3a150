/*
 * Builds a fixed-size dialog with a filling panel and a bottom strip of three buttons, and routes
 * OK and Close through the extension's Command calls. Any close of the window asks the extension
 * with a Close command carrying true, and the window stays open unless the reply is the boolean
 * true.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.REX.Common;
using REX.Common;

namespace REX.DReinfFootingSpread.Resources.Dialogs
{
    /// <summary>
    /// The main window of the spread-footing extension: the framework puts the input pages into
    /// MainPanel; OK runs the extension, Cancel and Close close it.
    /// </summary>
    public class MainForm : REXExtensionForm
    {
        private Button OKButton;
        private Button ButtonCancel;
        private Button btnClose;
        private Panel panel1;
        private Panel MainPanel;

        public MainForm(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets the caption of the window from the extension.
        /// </summary>
        public void SetLayout()
        {
            ThisExtension.System.SetCaption();
        }

        /// <summary>
        /// Setting DialogResult on a modal form also starts closing once this handler returns, so
        /// the Run command executes first and MainForm_Closing follows.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            REXCommand com = new REXCommand(REXCommandType.Run);
            ThisExtension.Command(ref com);
        }

        private void MainForm_Closing(object sender, FormClosingEventArgs e)
        {
            // The Close command's result decides whether the form may close.
            REXCommand com = new REXCommand(REXCommandType.Close);
            com.CommandObject = true;
            object result = ThisExtension.Command(ref com);
            e.Cancel = !(result is bool && (bool)result);
        }

        /// <summary>
        /// Sends Close with false, unlike the true that MainForm_Closing sends; the Cancel button
        /// has no handler and only sets DialogResult.
        /// </summary>
        private void ButtonClose_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            REXCommand com = new REXCommand(REXCommandType.Close);
            com.CommandObject = false;
            ThisExtension.Command(ref com);
        }

        private void InitializeComponent()
        {
            OKButton = new Button();
            ButtonCancel = new Button();
            btnClose = new Button();
            panel1 = new Panel();
            MainPanel = new Panel();
            panel1.SuspendLayout();
            SuspendLayout();

            OKButton.Name = "ButtonApply";
            OKButton.Text = "OK";
            OKButton.Size = new Size(75, 23);
            OKButton.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            OKButton.Location = new Point(536, 8);
            OKButton.Click += new EventHandler(OKButton_Click);

            ButtonCancel.Name = "ButtonCancel";
            ButtonCancel.Text = "Cancel";
            ButtonCancel.Size = new Size(75, 23);
            ButtonCancel.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            ButtonCancel.Location = new Point(617, 8);
            ButtonCancel.DialogResult = DialogResult.Cancel;

            btnClose.Name = "ButtonClose";
            btnClose.Text = "Close";
            btnClose.Size = new Size(75, 23);
            btnClose.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
            btnClose.Location = new Point(698, 8);
            btnClose.Click += new EventHandler(ButtonClose_Click);

            panel1.Name = "Buttons";
            panel1.Dock = DockStyle.Bottom;
            panel1.Height = 39;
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
            ResumeLayout(false);
        }
    }
}
