using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Robot.Components;
using REX.DSteelConnGuss;
using REX.DSteelConnGussComponents;
using RobotOM;
using SteelConnBracing;

namespace REX.DSteelConnGussBracing.Resources.Dialogs
{
    /// <summary>
    /// The bars page of one diagonal pair: bars 1 and 3 (upper left, lower right) or bars 2 and 4
    /// (upper right, lower left), each in a UsrCtrlBarNew panel, over the joint picture that the
    /// pair's BarsBitmapManager composes. Call SetProperties first, then SetLayout, then SetDialog;
    /// SetData writes the edited values back.
    /// </summary>
    public class UsrCtrlBars : REXExtensionControl
    {
        private IContainer components;
        private PictureBox pictureBox;
        private UsrCtrlBarNew firstBarControl;
        private UsrCtrlBarNew secondBarControl;

        private Data data;
        private BarsBitmapManager bitmapManager;
        private DiagSections diagSections;

        public UsrCtrlBars()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the page to the extension's data and to the pair's picture manager. fixBitmaps
        /// are the names of the position pictures the bar panels offer in their combos.
        /// </summary>
        public void SetProperties(REXExtension Ext, BarsBitmapManager manager, string[] fixBitmaps, DiagSections diagSections)
        {
            ThisExtension = Ext;
            data = ((BracingExtension)Ext).GetConnectionData();
            bitmapManager = manager;
            this.diagSections = diagSections;

            ManageBitmapsDelegate manageBitmaps = new ManageBitmapsDelegate(bitmapManager.ManageBitmaps);
            firstBarControl.SetProperties(Ext, FirstBar().bar, data, fixBitmaps, manageBitmaps, pictureBox, Properties.Resources.Manager, FirstNumber());
            secondBarControl.SetProperties(Ext, SecondBar().bar, data, fixBitmaps, manageBitmaps, pictureBox, Properties.Resources.Manager, FirstNumber() + 2);
        }

        public void SetLayout()
        {
            firstBarControl.SetLayout();
            secondBarControl.SetLayout();
        }

        /// <summary>
        /// Fills both panels (with the joint's profiles when the analysis program is attached),
        /// enables each by its bar's existence, and redraws the picture.
        /// </summary>
        public void SetDialog()
        {
            GussetCrossSessionProfiles(out RJointConnectionInfo info, out RJointProfile firstProfile, out RJointProfile secondProfile);
            if (info != null)
            {
                firstBarControl.SetDialog(info, firstProfile);
                secondBarControl.SetDialog(info, secondProfile);
            }
            else
            {
                firstBarControl.SetDialog();
                secondBarControl.SetDialog();
            }
            bool continuous = IsContinuousPair();
            firstBarControl.HideControls(FirstBar().exist, continuous);
            secondBarControl.HideControls(SecondBar().exist, continuous);
            bitmapManager.ManageBitmaps(pictureBox, UseCM66());
        }

        public void SetData()
        {
            firstBarControl.SetData();
            secondBarControl.SetData();
        }

        private Data.BarParams FirstBar()
        {
            return diagSections == DiagSections.diag13 ? data.diagonalUpperLeft : data.diagonalUpperRight;
        }

        private Data.BarParams SecondBar()
        {
            return diagSections == DiagSections.diag13 ? data.diagonalLowerRight : data.diagonalLowerLeft;
        }

        /// <summary>The number of the pair's first bar: 1 for bars 1-3, 2 for bars 2-4.</summary>
        private int FirstNumber()
        {
            return diagSections == DiagSections.diag13 ? 1 : 2;
        }

        /// <summary>True when this pair runs through the gusset uncut.</summary>
        private bool IsContinuousPair()
        {
            Data.GussCrossProfCutParams cut = data.gussetCross.profileCut;
            return diagSections == DiagSections.diag13
                ? cut == Data.GussCrossProfCutParams.UperLeft_LowerRight
                : cut == Data.GussCrossProfCutParams.LowerLeft_UperRight;
        }

        private bool UseCM66()
        {
            return data.globalParams.code == Data.JointCodeNumber.CM66;
        }

        /// <summary>
        /// The joint's connection info and the pair's two profiles when the analysis program is
        /// attached; all null otherwise.
        /// </summary>
        private void GussetCrossSessionProfiles(out RJointConnectionInfo info, out RJointProfile firstProfile, out RJointProfile secondProfile)
        {
            info = null;
            firstProfile = null;
            secondProfile = null;
            App.SteelGussetCross.GussetCrossExtension session = ((BracingExtension)ThisExtension).GetRobotSession();
            if (session == null || session.GetGussetCross() == null)
            {
                return;
            }
            RJointGussetCross joint = session.GetGussetCross();
            info = session.GetConnectionInfo();
            if (diagSections == DiagSections.diag13)
            {
                firstProfile = joint.DiagLeftUpper.Profile;
                secondProfile = joint.DiagRightLower.Profile;
            }
            else
            {
                firstProfile = joint.DiagRightUpper.Profile;
                secondProfile = joint.DiagLeftLower.Profile;
            }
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
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.firstBarControl = new REX.DSteelConnGussComponents.UsrCtrlBarNew();
            this.secondBarControl = new REX.DSteelConnGussComponents.UsrCtrlBarNew();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBox
            // 
            this.pictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.pictureBox.Location = new System.Drawing.Point(3, 3);
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.Size = new System.Drawing.Size(250, 250);
            this.pictureBox.TabStop = false;
            // 
            // firstBarControl
            // 
            this.firstBarControl.Location = new System.Drawing.Point(259, 3);
            this.firstBarControl.Name = "firstBarControl";
            // 
            // secondBarControl
            // 
            this.secondBarControl.Location = new System.Drawing.Point(259, 263);
            this.secondBarControl.Name = "secondBarControl";
            // 
            // UsrCtrlBars
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.firstBarControl);
            this.Controls.Add(this.secondBarControl);
            this.Name = "UsrCtrlBars";
            this.Size = new System.Drawing.Size(540, 520);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
