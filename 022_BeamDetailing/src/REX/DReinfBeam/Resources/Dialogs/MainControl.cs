using System.Windows.Forms;

using REX.Common;

namespace REX.DReinfBeam.Resources.Dialogs
{
    /// <summary>
    /// The control form of the extension, used where the host embeds the extension instead of
    /// opening MainForm: the framework puts the input pages into its MainPanel.
    /// </summary>
    public class MainControl : REXExtensionControl
    {
        private Panel MainPanel;

        public MainControl(REXExtension Ext)
            : base(Ext)
        {
            MainPanel = new Panel();
            MainPanel.Name = "MainPanel";
            MainPanel.Dock = DockStyle.Fill;
            SuspendLayout();
            Controls.Add(MainPanel);
            Name = "MainControl";
            ResumeLayout(false);
        }
    }
}
