/*
 * Lays out a dialog shell with a fill-docked contents panel above a bottom-docked, right-to-left
 * button strip. Both constructors build it through InitializeComponent. Once the base Load
 * handling has run, the button strip's StretchControls is applied.
 */
using System;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BCommonForm
      : BExtensionForm
    {
        #region Designed

        #region Specialized Accessors 

        public virtual BFlowLayoutPanel ButtonsFlowLayoutPanel { get { return this._ButtonsFlowLayoutPanel; } }

        public virtual BSingleTabPanel ContentsPanel { get { return this._ContentsPanel; } }
        #endregion
        #region Storage
        private BFlowLayoutPanel _ButtonsFlowLayoutPanel;

        private BSingleTabPanel _ContentsPanel;
        #endregion
        /// <summary>
        /// Adds the fill panel before the button strip. WinForms docks controls from the end of the
        /// collection first, so the strip claims the bottom edge and the contents fill the rest.
        /// </summary>
        private void InitializeComponent()
        {
            this._ButtonsFlowLayoutPanel = new BFlowLayoutPanel();
            this._ContentsPanel = new BSingleTabPanel();
            this.SuspendLayout();
            this._ButtonsFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._ButtonsFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this._ButtonsFlowLayoutPanel.Name = "ButtonsFlowLayoutPanel";
            this._ButtonsFlowLayoutPanel.Padding = new System.Windows.Forms.Padding(6);
            this._ButtonsFlowLayoutPanel.TrimToMax = true;
            this._ContentsPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._ContentsPanel.Name = "ContentsPanel";
            this._ContentsPanel.UseShadow = false;
            this.Controls.Add(this._ContentsPanel);
            this.Controls.Add(this._ButtonsFlowLayoutPanel);
            this.Padding = new System.Windows.Forms.Padding(3);
            this.ResumeLayout(false);
        }
        #endregion

        #region General Use 

        public BCommonForm()
        {
            this.InitializeComponent();
        }

        public BCommonForm(BExtension extension)
          : base(extension)
        {
            this.InitializeComponent();
        }
        #endregion

        #region Layout 

        protected override void OnLoad(EventArgs e)
        {
            // Base Call
            base.OnLoad(e);

            // Assert Controls
            this.ButtonsFlowLayoutPanel.StretchControls();
        }
        #endregion
    }
}
