/*
 * Builds a status strip docked to fill the control, holding a header label, a message label that
 * stretches over the free width and a 100-pixel progress bar. Both constructors run the same
 * layout. Dispose frees the component container before the base cleanup.
 */
using System.ComponentModel;
using System.Windows.Forms;
using REX.Common;

namespace REX.DInventor2Robot.Resources.Dialogs
{
    /// <summary>
    /// The module's main control: MainForm shows it in its MainPanel, below the options. It carries the
    /// status bar that the engine finds by name (Status: StatusHeaderLabel, StatusLabel, StatusProgress)
    /// and to which it connects the progress of a transfer. The options themselves are on MainForm.
    /// </summary>
    public class MainControl : REXExtensionControl
    {
        private IContainer components;
        private StatusStrip status;
        private ToolStripStatusLabel statusHeaderLabel;
        private ToolStripStatusLabel statusLabel;
        private ToolStripProgressBar statusProgress;

        public MainControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The extension goes to REXExtensionControl before any child exists, so the base is set up
        /// first.
        /// </summary>
        public MainControl(REXExtension Ext)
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
            this.status = new System.Windows.Forms.StatusStrip();
            this.statusHeaderLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusProgress = new System.Windows.Forms.ToolStripProgressBar();
            this.status.SuspendLayout();
            this.SuspendLayout();
            // 
            // statusHeaderLabel
            // 
            this.statusHeaderLabel.Name = "StatusHeaderLabel";
            // 
            // statusLabel
            // 
            this.statusLabel.Name = "StatusLabel";
            this.statusLabel.Spring = true;
            this.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // statusProgress
            // 
            this.statusProgress.Name = "StatusProgress";
            this.statusProgress.Size = new System.Drawing.Size(100, 16);
            // 
            // status
            // 
            this.status.Dock = System.Windows.Forms.DockStyle.Fill;
            this.status.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.statusHeaderLabel,
                this.statusLabel,
                this.statusProgress});
            this.status.Name = "Status";
            this.status.SizingGrip = false;
            // 
            // MainControl
            // 
            this.Controls.Add(this.status);
            this.Name = "MainControl";
            this.Size = new System.Drawing.Size(346, 24);
            this.status.ResumeLayout(false);
            this.status.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
