/*
 * A composite panel holding two UsrCtrlBoltsSeatBracket children, one for the upper seat bracket
 * bolts and one for the lower. The constructor creates both in InitializeComponent and then gives
 * each the same extension, picture box, images, data, dialog type, side and resource manager. The
 * children differ only in their bolt parameters and length. SetLayout, SetDialog, SetData and
 * EnableControls each call the upper child first and then the lower one, so both halves always
 * stay in the same state.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Robot.Tools;
using REX.DSteelConnBeamData;
using REX.Common.Engine.Controls;

namespace REX.DSteelConnComponents
{
    public class UsrCtrlBoltsSeatsBrackets : REXExtensionControl, RassExtensionDialInterface
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
    
        public UsrCtrlBoltsSeatsBrackets(REXExtension Ext,
            PictureBox pictureBox, string[] img, Data data, Data.DialogType type,
            Data.Side side, System.Resources.ResourceManager ResourceManager,
            Data.BoltsParams bolts_upper, Data.BoltsParams bolts_lower,
            Data.RexDouble length_upper, Data.RexDouble length_lower)
        {
            // This must run first, because it creates the two child controls. Calling
            // SetParameters on the still-null fields would throw a NullReferenceException.
            InitializeComponent();

            // The upper child is bound to bolts_upper and length_upper. The lower child below gets
            // the matching lower values, so swapping these arguments would silently cross the two
            // brackets' data.
            UsrCtrlBoltsUpSeatBracket.SetParameters(Ext, pictureBox, img,
                                              bolts_upper, data, length_upper,
                                              type , side, 
                                              ResourceManager);
            UsrCtrlBoltsDownSeatBracket.SetParameters(Ext, pictureBox, img,
                                              bolts_lower, data, length_lower,
                                              type, side, 
                                              ResourceManager);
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBoltsSeatsBrackets));
            this.UsrCtrlBoltsUpSeatBracket = new REX.DSteelConnComponents.UsrCtrlBoltsSeatBracket();
            this.UsrCtrlBoltsDownSeatBracket = new REX.DSteelConnComponents.UsrCtrlBoltsSeatBracket();
            this.SuspendLayout();
            // 
            // UsrCtrlBoltsUpSeatBracket
            // 
            resources.ApplyResources(this.UsrCtrlBoltsUpSeatBracket, "UsrCtrlBoltsUpSeatBracket");
            this.UsrCtrlBoltsUpSeatBracket.Name = "UsrCtrlBoltsUpSeatBracket";
            this.UsrCtrlBoltsUpSeatBracket.ThisExtension = null;
            // 
            // UsrCtrlBoltsDownSeatBracket
            // 
            resources.ApplyResources(this.UsrCtrlBoltsDownSeatBracket, "UsrCtrlBoltsDownSeatBracket");
            this.UsrCtrlBoltsDownSeatBracket.Name = "UsrCtrlBoltsDownSeatBracket";
            this.UsrCtrlBoltsDownSeatBracket.ThisExtension = null;
            // 
            // UsrCtrlBoltsSeatsBrackets
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.UsrCtrlBoltsDownSeatBracket);
            this.Controls.Add(this.UsrCtrlBoltsUpSeatBracket);
            this.Name = "UsrCtrlBoltsSeatsBrackets";
            this.ResumeLayout(false);
        }
        #endregion
        /// <summary>
        /// The fields are typed as UsrCtrlBoltsSeatBracket, so the hiding methods declared there
        /// are the ones called, and they forward to UsrCtrlBolts.
        /// </summary>
        public void SetLayout()
        {
            UsrCtrlBoltsUpSeatBracket.SetLayout();
            UsrCtrlBoltsDownSeatBracket.SetLayout();
        }

        public void SetDialog()
        {
            UsrCtrlBoltsUpSeatBracket.SetDialog();
            UsrCtrlBoltsDownSeatBracket.SetDialog();
        }

        public void SetData()
        {
            UsrCtrlBoltsUpSeatBracket.SetData();
            UsrCtrlBoltsDownSeatBracket.SetData();
        }

        /// <summary>
        /// Each child handles the enable flag on its own, so after this call both halves are
        /// enabled or disabled together.
        /// </summary>
        public void EnableControls(bool enable)
        {
            UsrCtrlBoltsUpSeatBracket.EnableControls(enable);
            UsrCtrlBoltsDownSeatBracket.EnableControls(enable);
        }

        /// <summary>
        /// These are public fields assigned in InitializeComponent, and they stay null until the
        /// constructor has called it.
        /// </summary>
        public UsrCtrlBoltsSeatBracket UsrCtrlBoltsUpSeatBracket;
        public UsrCtrlBoltsSeatBracket UsrCtrlBoltsDownSeatBracket;

    }
}
