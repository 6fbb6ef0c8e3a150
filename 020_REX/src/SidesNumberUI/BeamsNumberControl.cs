/*
 * User control for choosing a one-sided or two-sided beam connection and a symmetry option, bound
 * to the Selection part of the joint data. SetDialog copies the data into the controls with events
 * frozen. The change handlers write each choice back and refresh the selection panel, the preview
 * and the layouts, and SetData copies both controls back in one step. SetDialog must run before
 * any handler fires, because data and extension are assigned only there.
 */
namespace SidesNumberUI
{
    using App.SteelConnection;
    using ConnectionSelection;
    using REX;
    using REX.Common;
    using REX.Common.Robot.Tools;
    using System;
    using System.Windows.Forms;

    internal class BeamsNumberControl : REXExtensionControl, RassExtensionDialInterface
    {
        private System.ComponentModel.IContainer components = null;
        private GroupBox sidesNumberGroupBox;
        private CheckBox symetricCheckBox;
        private RadioButton doubleRadioButton;
        private RadioButton oneRadioButton;
        private REX.DSteelConnBeamData.Data data;
        private SteelConnectionExtension extension;
        private ConnectionSelectionPanel selectionPanel;
        /// <summary>
        /// While true, both CheckedChanged handlers return at once, so filling the controls in
        /// SetDialog neither writes to the data nor refreshes the selection.
        /// </summary>
        private bool bFreezeEvents;

        public BeamsNumberControl()
        {
            this.InitializeComponent();
        }

        public BeamsNumberControl(REXExtension Ext, ConnectionSelectionPanel bMgr) : base(Ext)
        {
            this.InitializeComponent();
            this.selectionPanel = bMgr;
        }

        /// <summary>
        /// Only the one-side button has a handler. Checking the double button unchecks this one, so
        /// both choices pass through here, and Checked false means the left beam exists.
        /// </summary>
        private void OneRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.bFreezeEvents)
            {
                RadioButton button = sender as RadioButton;
                this.data.Selection.beamExistLeft = !button.Checked;
                this.symetricCheckBox.Enabled = !button.Checked;
                if (button.Checked)
                {
                    this.symetricCheckBox.Checked = false;
                }
                this.selectionPanel.ApplySelection();
                if (this.extension.GetSelectElementControl().Preview != null)
                {
                    this.extension.GetSelectElementControl().Preview.RefreshOptions();
                }
                ((RassExtensionInterface) this.ThisExtension).SetVisibleLayouts();
            }
        }

        private void SymetricCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.bFreezeEvents)
            {
                CheckBox box = sender as CheckBox;
                this.data.Selection.symmetrical = box.Checked;
                ((RassExtensionInterface) this.ThisExtension).CopyRightToLeft(this.data.Selection.symmetrical);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        public void SetLayout()
        {
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BeamsNumberControl));
            this.sidesNumberGroupBox = new System.Windows.Forms.GroupBox();
            this.symetricCheckBox = new System.Windows.Forms.CheckBox();
            this.doubleRadioButton = new System.Windows.Forms.RadioButton();
            this.oneRadioButton = new System.Windows.Forms.RadioButton();
            this.sidesNumberGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // SidesNumberGroupBox
            // 
            this.sidesNumberGroupBox.Controls.Add(this.symetricCheckBox);
            this.sidesNumberGroupBox.Controls.Add(this.doubleRadioButton);
            this.sidesNumberGroupBox.Controls.Add(this.oneRadioButton);
            resources.ApplyResources(this.sidesNumberGroupBox, "SidesNumberGroupBox");
            this.sidesNumberGroupBox.Name = "SidesNumberGroupBox";
            this.sidesNumberGroupBox.TabStop = false;
            // 
            // SymetricCheckBox
            // 
            resources.ApplyResources(this.symetricCheckBox, "SymetricCheckBox");
            this.symetricCheckBox.Name = "SymetricCheckBox";
            this.symetricCheckBox.UseVisualStyleBackColor = true;
            this.symetricCheckBox.CheckedChanged += new System.EventHandler(this.SymetricCheckBox_CheckedChanged);
            // 
            // DoubleRadioButton
            // 
            resources.ApplyResources(this.doubleRadioButton, "DoubleRadioButton");
            this.doubleRadioButton.Name = "DoubleRadioButton";
            this.doubleRadioButton.TabStop = true;
            this.doubleRadioButton.UseVisualStyleBackColor = true;
            // 
            // OneRadioButton
            // 
            resources.ApplyResources(this.oneRadioButton, "OneRadioButton");
            this.oneRadioButton.Name = "OneRadioButton";
            this.oneRadioButton.TabStop = true;
            this.oneRadioButton.UseVisualStyleBackColor = true;
            this.oneRadioButton.CheckedChanged += new System.EventHandler(this.OneRadioButton_CheckedChanged);
            // 
            // UsrCtrlBeamsNumber
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.sidesNumberGroupBox);
            this.Name = "UsrCtrlBeamsNumber";
            this.sidesNumberGroupBox.ResumeLayout(false);
            this.sidesNumberGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }

        public void SetDialog()
        {
            this.extension = (SteelConnectionExtension) this.ThisExtension;
            this.data = this.extension.GetJointData();
            // The side choice is offered only for these four joint codes.
            bool flag = ((this.data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.PN03200) || (this.data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL)) || ((this.data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004) || (this.data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA));
            this.bFreezeEvents = true;
            this.symetricCheckBox.Checked = this.data.Selection.symmetrical;
            this.doubleRadioButton.Checked = this.data.Selection.beamExistLeft;
            this.oneRadioButton.Checked = !this.data.Selection.beamExistLeft;
            // A joint taken from the structure keeps its side count fixed, whatever its code.
            this.doubleRadioButton.Enabled = this.data.Global.isFromStructure ? false : flag;
            this.oneRadioButton.Enabled = this.data.Global.isFromStructure ? false : flag;
            // Symmetry is available only when the code allows it and the left beam exists; for
            // example, code EURO2004 with beamExistLeft false leaves the box disabled.
            this.symetricCheckBox.Enabled = flag && this.data.Selection.beamExistLeft;
            this.bFreezeEvents = false;
        }

        public void SetData()
        {
            this.data.Selection.symmetrical = this.symetricCheckBox.Checked;
            // beamExistLeft follows the double button, which is the inverse of the one-side
            // button.
            this.data.Selection.beamExistLeft = this.doubleRadioButton.Checked;
        }

        public bool Validate()
        {
            return true;
        }
    }
}
