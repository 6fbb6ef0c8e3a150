/*
 * Edits how one diagonal pair is fixed to the gusset. diagSections picks the pair's two bar
 * records from the extension's shared connection data, each record's connector goes to its own
 * panel, and the pair's bitmap manager redraws the shared picture. SetParameters stores data,
 * bitmapManager and diagSections, and the other methods dereference these, so they fail until it
 * has run.
 */
using System.ComponentModel;
using System.Windows.Forms;
using REX.Common;
using REX.DSteelConnGuss;
using REX.DSteelConnGussComponents;
using SteelConnBracing;

namespace REX.DSteelConnGussBracing.Resources.Dialogs
{
    /// <summary>
    /// The connectors page of one diagonal pair: the bolts or welds fixing bars 1 and 3 (upper
    /// left, lower right) or bars 2 and 4 (upper right, lower left) to the gusset, each in a
    /// UsrCtrlConnectors panel, over the joint picture that the pair's BarsBitmapManager composes.
    /// Call SetParameters first, then SetLayout, then SetDialog; SetData writes the values back.
    /// </summary>
    public class UsrCtrlChordConnectors : REXExtensionControl
    {
        private IContainer components;
        private PictureBox pictureBox;
        private UsrCtrlConnectors firstConnectorControl;
        private UsrCtrlConnectors secondConnectorControl;

        private Data data;
        private BarsBitmapManager bitmapManager;
        private DiagSections diagSections;

        public UsrCtrlChordConnectors()
        {
            InitializeComponent();
        }

        public void SetParameters(REXExtension Ext, BarsBitmapManager manager, DiagSections diagSections)
        {
            ThisExtension = Ext;
            data = ((BracingExtension)Ext).GetConnectionData();
            bitmapManager = manager;
            this.diagSections = diagSections;
            // Both panels share one data object, but each gets only its own bar's connector record
            // to edit.
            firstConnectorControl.SetParameters(Ext, FirstBar().connector, data);
            secondConnectorControl.SetParameters(Ext, SecondBar().connector, data);
        }

        public void SetLayout()
        {
            firstConnectorControl.SetLayout();
            secondConnectorControl.SetLayout();
        }

        /// <summary>
        /// Fills both panels, enables the bolt or weld inputs by each bar's existence and fixing,
        /// and redraws the picture.
        /// </summary>
        public void SetDialog()
        {
            firstConnectorControl.SetDialog();
            secondConnectorControl.SetDialog();
            bool continuous = IsContinuousPair();
            // Bolt inputs are enabled only when fixType is bolted; any other fix type passes
            // false. The pair's continuity flag goes to both panels alike.
            firstConnectorControl.SetProperControls(FirstBar().exist, FirstBar().fixType == Data.FixTypeParams.bolted, continuous);
            secondConnectorControl.SetProperControls(SecondBar().exist, SecondBar().fixType == Data.FixTypeParams.bolted, continuous);
            // The design code is read from the data on each call, so a code change shows in the
            // picture at the next SetDialog.
            bitmapManager.ManageBitmaps(pictureBox, data.globalParams.code == Data.JointCodeNumber.CM66);
        }

        public void SetData()
        {
            // Only the panel values are written back; the picture is not redrawn here.
            firstConnectorControl.SetData();
            secondConnectorControl.SetData();
        }

        private Data.BarParams FirstBar()
        {
            // Any diagSections value other than diag13 selects the 2-4 pair.
            return diagSections == DiagSections.diag13 ? data.diagonalUpperLeft : data.diagonalUpperRight;
        }

        private Data.BarParams SecondBar()
        {
            return diagSections == DiagSections.diag13 ? data.diagonalLowerRight : data.diagonalLowerLeft;
        }

        /// <summary>True when this pair runs through the gusset uncut.</summary>
        private bool IsContinuousPair()
        {
            // A cut naming the other pair, or any other cut value, gives false.
            Data.GussCrossProfCutParams cut = data.gussetCross.profileCut;
            return diagSections == DiagSections.diag13
                ? cut == Data.GussCrossProfCutParams.UperLeft_LowerRight
                : cut == Data.GussCrossProfCutParams.LowerLeft_UperRight;
        }

        protected override void Dispose(bool disposing)
        {
            // components is released only on an explicit Dispose, not from a finalizer.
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
            this.firstConnectorControl = new REX.DSteelConnGussComponents.UsrCtrlConnectors();
            this.secondConnectorControl = new REX.DSteelConnGussComponents.UsrCtrlConnectors();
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
            // firstConnectorControl
            // 
            this.firstConnectorControl.Location = new System.Drawing.Point(259, 3);
            this.firstConnectorControl.Name = "firstConnectorControl";
            // 
            // secondConnectorControl
            // 
            this.secondConnectorControl.Location = new System.Drawing.Point(259, 263);
            this.secondConnectorControl.Name = "secondConnectorControl";
            // 
            // UsrCtrlChordConnectors
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.firstConnectorControl);
            this.Controls.Add(this.secondConnectorControl);
            this.Name = "UsrCtrlChordConnectors";
            this.Size = new System.Drawing.Size(540, 520);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
