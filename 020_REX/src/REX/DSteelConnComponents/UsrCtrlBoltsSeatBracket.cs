/*
 * A bolt-parameters panel derived from UsrCtrlBolts that only re-applies values from its own
 * resource file to the inherited controls and otherwise defers to the base class. Its SetLayout,
 * SetDialog and SetData hide the base methods with new and simply forward to them. The
 * parameter-taking constructor ignores every argument and only runs the parameterless one.
 */
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Robot;
using REX.Common.Robot.Tools;
using REX.Common.Engine.Controls;
using REX.DSteelConnBeamData;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

namespace REX.DSteelConnComponents
{
    public class UsrCtrlBoltsSeatBracket : UsrCtrlBolts
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Every argument is discarded. The bolt data reaches the control through SetParameters,
        /// which UsrCtrlBoltsSeatsBrackets calls after construction.
        /// </summary>
        public UsrCtrlBoltsSeatBracket(REXExtension Ext,  
            PictureBox pictureBox, Image[] img, Data.BoltsParams bolts, 
            Data data, Data.Side side) : this()
        {
        }

        public UsrCtrlBoltsSeatBracket()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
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

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBoltsSeatBracket));
            TittleGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // TittleGroupBox
            // 
            resources.ApplyResources(TittleGroupBox, "TittleGroupBox");
            // 
            // SpacingHLabel
            // 
            resources.ApplyResources(SpacingHLabel, "SpacingHLabel");
            // 
            // e2DistanceLabel
            // 
            resources.ApplyResources(e2DistanceLabel, "e2DistanceLabel");
            // 
            // e1DistanceLabel
            // 
            resources.ApplyResources(e1DistanceLabel, "e1DistanceLabel");
            // 
            // RowsLabel
            // 
            resources.ApplyResources(RowsLabel, "RowsLabel");
            // 
            // ColsLabel
            // 
            resources.ApplyResources(ColsLabel, "ColsLabel");
            // 
            // DiameterComboBox
            // 
            resources.ApplyResources(DiameterComboBox, "DiameterComboBox");
            // 
            // ClassComboBox
            // 
            resources.ApplyResources(ClassComboBox, "ClassComboBox");
            // 
            // DiameterLabel
            // 
            resources.ApplyResources(DiameterLabel, "DiameterLabel");
            // 
            // ClassLabel
            // 
            resources.ApplyResources(ClassLabel, "ClassLabel");
            // 
            // e2IndexLabel
            // 
            resources.ApplyResources(e2IndexLabel, "e2IndexLabel");
            // 
            // e1IndexLabel
            // 
            resources.ApplyResources(e1IndexLabel, "e1IndexLabel");
            // 
            // pIndexLabel
            // 
            resources.ApplyResources(pIndexLabel, "pIndexLabel");
            // 
            // p2IndexLabel
            // 
            resources.ApplyResources(p2IndexLabel, "p2IndexLabel");
            // 
            // SpacingVLabel
            // 
            resources.ApplyResources(SpacingVLabel, "SpacingVLabel");
            // 
            // wLabel
            // 
            resources.ApplyResources(wLabel, "wLabel");
            // 
            // kLabel
            // 
            resources.ApplyResources(kLabel, "kLabel");
            // 
            // pEditBox
            // 
            resources.ApplyResources(pEditBox, "pEditBox");
            // 
            // p2EditBox
            // 
            resources.ApplyResources(p2EditBox, "p2EditBox");
            // 
            // e2EditBox
            // 
            resources.ApplyResources(e2EditBox, "e2EditBox");
            // 
            // e1EditBox
            // 
            resources.ApplyResources(e1EditBox, "e1EditBox");
            // 
            // wEditBox
            // 
            resources.ApplyResources(wEditBox, "wEditBox");
            // 
            // kEditBox
            // 
            resources.ApplyResources(kEditBox, "kEditBox");
            // 
            // CenterCheckBox
            // 
            resources.ApplyResources(CenterCheckBox, "CenterCheckBox");
            // 
            // UsrCtrlBoltsSeatBracket
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "UsrCtrlBoltsSeatBracket";
            TittleGroupBox.ResumeLayout(false);
            TittleGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Because this hides rather than overrides, a call made through a UsrCtrlBolts reference
        /// runs the base method directly. Either way the outcome is the same, since this version
        /// only forwards.
        /// </summary>
        public new void SetLayout()
        {
            base.SetLayout();
        }

        public new void SetDialog()
        {
            base.SetDialog();
        }

        public new void SetData()
        {
            base.SetData();
        }
    }
}
