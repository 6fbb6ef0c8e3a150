/*
 * A Windows Forms panel that edits the angle members of a column base connection and their bolts,
 * held in ThisData.Angles. Each host has its own overrides: the _CodeIndependent ones use a Revit
 * profile control and the _Robot ones use a Robot profile control, each hosted in elementPanel.
 * SetLayout_Common sets units and limits on the edit boxes, the SetDialog overrides load data into
 * the controls, and the SetData overrides write it back. SetData writes the shared fields through
 * SetData_Common before the profile control saves its own. The matching InitializeControl override
 * must create the profile control before that host's SetDialog or SetData runs, since they use it
 * without a null check.
 */
using System.Linq;

namespace AngleBaseControls
{
    internal class AngleBaseControl : ConnectionEditing.ConnectionEditorControl
    {
        /// <summary>
        /// Created only by InitializeControl_CodeIndependent; it stays null otherwise, for example
        /// after the parameterless constructor.
        /// </summary>
        private REX.DSteelConnColumnB.Resources.Dialogs.Revit.UserCtrlProfile m_RevitProfileAngleCtrl;
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox AngleGroupBox;
        /// <summary>
        /// Angle length, loaded from and saved to ThisData.Angles.l.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox laEditBox;
        private System.Windows.Forms.GroupBox BoltsGroupBox;
        private System.Windows.Forms.Label LengthLabel;
        private System.Windows.Forms.ComboBox GradeComboBox;
        private System.Windows.Forms.ComboBox DiameterComboBox;
        private System.Windows.Forms.Label GradeLabel;
        private System.Windows.Forms.Label DiameterLabel;
        private REX.Common.Engine.Controls.REXIndexLabel laIndexLabel;
        private System.Windows.Forms.Label SpacingLabel;
        private System.Windows.Forms.Label NumberLabel;
        /// <summary>
        /// Bound to ThisData.Angles.a.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox ehEditBox;
        /// <summary>
        /// Bolt count, limited to 1..2 and stored in ThisData.Angles.n after truncation to int.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox nbEditBox;
        private System.Windows.Forms.Label DistanceLabel;
        /// <summary>
        /// Bound to ThisData.Angles.e.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox pEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel ehIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel nbIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel pIndexLabel;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        /// <summary>
        /// Holds the profile sub-control added by an InitializeControl override, docked to fill the
        /// panel.
        /// </summary>
        public System.Windows.Forms.Panel elementPanel;
        /// <summary>
        /// Created only by InitializeControl_Robot.
        /// </summary>
        public REX.Common.Robot.Components.UserCtrlProfileWithLabels robotProfileControl;

        /// <summary>
        /// Builds the designer layout only; no profile sub-control is created and InitializeControl
        /// is not called.
        /// </summary>
        public AngleBaseControl() : base()
        {
            InitializeComponent();
        }

        /// <summary>
        /// InitializeControl runs after InitializeComponent because the overrides add to
        /// elementPanel, which must already exist.
        /// </summary>
        public AngleBaseControl(REX.Common.REXExtension Ext) : base(Ext)
        {
            InitializeComponent();
            InitializeControl();
        }

        protected override void InitializeControl_CodeIndependent()
        {
            m_RevitProfileAngleCtrl = new REX.DSteelConnColumnB.Resources.Dialogs.Revit.UserCtrlProfile(ThisMainExtension);
            elementPanel.Controls.Add(m_RevitProfileAngleCtrl);
            m_RevitProfileAngleCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
        }

        protected override void InitializeControl_Robot()
        {
            robotProfileControl = new REX.Common.Robot.Components.UserCtrlProfileWithLabels();
            // Set up as a stiffener joint component.
            robotProfileControl.SetParameters(ThisExtension, RobotOM.IRJointComponentType.I_JCT_STIFFENER);
            elementPanel.Controls.Add(robotProfileControl);
            robotProfileControl.Dock = System.Windows.Forms.DockStyle.Fill;
        }

        protected override void SetLayout_Common()
        {
            DFM.AddUnitObject(laEditBox, REX.Common.REXUnits.EnumUnits.EUT_LENGTH, 1);
            DFM.AddUnitObject(nbEditBox, REX.Common.REXUnits.EnumUnits.EUT_DIMENSION_LESS, 1);
            DFM.AddUnitObject(ehEditBox, REX.Common.REXUnits.EnumUnits.EUT_LENGTH, 1);
            DFM.AddUnitObject(pEditBox, REX.Common.REXUnits.EnumUnits.EUT_LENGTH, 1);

            // Lengths must be at least 1e-12, which makes them effectively positive; the bolt
            // count may only be 1 or 2.
            DFM.SetBaseMinValue(laEditBox, true, 1e-12);
            DFM.SetBaseMinValue(nbEditBox, true, 1.0);
            DFM.SetBaseMaxValue(nbEditBox, true, 2.0);
            DFM.SetBaseMinValue(ehEditBox, true, 1e-12);
            DFM.SetBaseMinValue(pEditBox, true, 1e-12);
        }

        protected override void SetDialog_CodeIndependent()
        {
            // Items are cleared before filling, so repeated SetDialog calls do not duplicate them.
            m_RevitProfileAngleCtrl.GetMaterialComboBox().Items.Clear();
            m_RevitProfileAngleCtrl.GetMaterialComboBox().Items.AddRange(ThisData.Global.availableMaterials);

            m_RevitProfileAngleCtrl.GetSectionComboBox().Items.Clear();
            // Section names are the keys of the Revit factory settings' Sections.
            m_RevitProfileAngleCtrl.AddSectionItems(ThisMainExtension.RevitFactoryAccess.GetSettings().Sections.Keys.ToArray());
            m_RevitProfileAngleCtrl.SetLayout(ThisData.Angles.section, null);
            GradeComboBox.Items.Clear();
            DiameterComboBox.Items.Clear();

            // If the global list is empty, the combo stays empty with no selection.
            if (ThisData.Global.availableBoltsClasses.Length != 0)
            {
                // bolt class 
                GradeComboBox.Items.AddRange(ThisData.Global.availableBoltsClasses);
                // If the stored class is not in the list, SelectedIndex stays -1 and the first
                // item is chosen, so a later save replaces the stored value.
                GradeComboBox.SelectedItem = ThisData.Angles.className;
                if (GradeComboBox.SelectedIndex < 0)
                    GradeComboBox.SelectedIndex = 0;
            }

            if (ThisData.Global.availableBoltDiameters.Length != 0)
            {
                // bolt diameter
                DiameterComboBox.Items.AddRange(ThisData.Global.availableBoltDiameters);
                DiameterComboBox.SelectedItem = ThisData.Angles.diam;
                if (DiameterComboBox.SelectedIndex < 0)
                    DiameterComboBox.SelectedIndex = 0;
            }

            DFM.SetDataBase(laEditBox, ThisData.Angles.l);
            DFM.SetDataBase(nbEditBox, ThisData.Angles.n);
            DFM.SetDataBase(ehEditBox, ThisData.Angles.a);
            DFM.SetDataBase(pEditBox, ThisData.Angles.e);

            // Only a pinned column base has the profile control load its own dialog data.
            if (ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED)
            {
                // Set Base Plate dialog first
                m_RevitProfileAngleCtrl.SetDialog();
            }
        }

        protected override void SetDialog_Robot()
        {
            // The section is bound through the Robot control, with this control's SetDialog passed
            // as the callback.
            robotProfileControl.BindSection(ThisData.Angles.section, SetDialog);

            GradeComboBox.Items.Clear();
            DiameterComboBox.Items.Clear();

            // Same combo filling and first-item fallback as the Revit path.
            if (ThisData.Global.availableBoltsClasses.Length != 0)
            {
                // bolt class 
                GradeComboBox.Items.AddRange(ThisData.Global.availableBoltsClasses);
                GradeComboBox.SelectedItem = ThisData.Angles.className;
                if (GradeComboBox.SelectedIndex < 0)
                    GradeComboBox.SelectedIndex = 0;
            }

            if (ThisData.Global.availableBoltDiameters.Length != 0)
            {
                // bolt diameter
                DiameterComboBox.Items.AddRange(ThisData.Global.availableBoltDiameters);
                DiameterComboBox.SelectedItem = ThisData.Angles.diam;
                if (DiameterComboBox.SelectedIndex < 0)
                    DiameterComboBox.SelectedIndex = 0;
            }

            DFM.SetDataBase(laEditBox, ThisData.Angles.l);
            DFM.SetDataBase(nbEditBox, ThisData.Angles.n);
            DFM.SetDataBase(ehEditBox, ThisData.Angles.a);
            DFM.SetDataBase(pEditBox, ThisData.Angles.e);

            // Robot profile data is loaded only for interface type 4 with joint kind 0. The pinned
            // joint's Square is cast to a column square to reach its Profile, which is passed with
            // the connection info.
            if (ThisMainExtension.IsInterfaceType4 && ((ColumnBaseJoint.ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetJointKind() == 0)
            {
                // Set Base Plate dialog first
                robotProfileControl.SetDialog(((RobotOM.IRJointColumnSquare)((RobotOM.IRJointPinnedColumnBase) ((ColumnBaseJoint.ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetPinnedJoint()).Square).Profile, ((ColumnBaseJoint.ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetConnectionInfo());
            }
        }

        protected override void SetData_Common()
        {
            ThisData.Angles.l = DFM.GetDataBase(laEditBox);
            // Truncating cast: within the 1..2 limit, a value such as 1.5 becomes 1.
            ThisData.Angles.n = (int)DFM.GetDataBase(nbEditBox);
            ThisData.Angles.a = DFM.GetDataBase(ehEditBox);
            ThisData.Angles.e = DFM.GetDataBase(pEditBox);

            // These null checks keep the stored class and diameter when a combo has no selection,
            // such as when its list was empty.
            if (GradeComboBox.SelectedItem != null)
                ThisData.Angles.className = GradeComboBox.SelectedItem.ToString();
            if (DiameterComboBox.SelectedItem != null)
                ThisData.Angles.diam = DiameterComboBox.SelectedItem.ToString();
        }

        protected override void SetData_CodeIndependent()
        {
            // Common data for angles
            SetData_Common();

            // Data from generic control
            m_RevitProfileAngleCtrl.SetData();
        }

        protected override void SetData_Robot()
        {
            // Common data for angles
            SetData_Common();

            // Data from generic control
            robotProfileControl.SetData();
        }

        /// <summary> 
        /// Release the residual elements.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are disposed only when disposing is true, not from a finalizer.
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Methods and feature required by the designer - DO NOT MODIFY
        /// This method contains the content generated using the Code Editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AngleBaseControl));
            this.AngleGroupBox = new System.Windows.Forms.GroupBox();
            this.elementPanel = new System.Windows.Forms.Panel();
            this.laIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.LengthLabel = new System.Windows.Forms.Label();
            this.laEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.BoltsGroupBox = new System.Windows.Forms.GroupBox();
            this.pIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.ehIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.nbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.DistanceLabel = new System.Windows.Forms.Label();
            this.pEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.ehEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.nbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.SpacingLabel = new System.Windows.Forms.Label();
            this.NumberLabel = new System.Windows.Forms.Label();
            this.GradeComboBox = new System.Windows.Forms.ComboBox();
            this.DiameterComboBox = new System.Windows.Forms.ComboBox();
            this.GradeLabel = new System.Windows.Forms.Label();
            this.DiameterLabel = new System.Windows.Forms.Label();
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            AngleGroupBox.SuspendLayout();
            BoltsGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.pictureBox).BeginInit();
            SuspendLayout();
            // 
            // AngleGroupBox
            // 
            AngleGroupBox.Controls.Add(this.elementPanel);
            AngleGroupBox.Controls.Add(this.laIndexLabel);
            AngleGroupBox.Controls.Add(this.LengthLabel);
            AngleGroupBox.Controls.Add(this.laEditBox);
            resources.ApplyResources(AngleGroupBox, "AngleGroupBox");
            AngleGroupBox.Name = "AngleGroupBox";
            AngleGroupBox.TabStop = false;
            // 
            // elementPanel
            // 
            resources.ApplyResources(this.elementPanel, "m_ElementPanel");
            this.elementPanel.Name = "m_ElementPanel";
            // 
            // laIndexLabel
            // 
            this.laIndexLabel.IndexCoeff = 0.9;
            this.laIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.laIndexLabel, "laIndexLabel");
            this.laIndexLabel.Name = "laIndexLabel";
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // laEditBox
            // 
            this.laEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.laEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.laEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.laEditBox.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.laEditBox.Complex = false;
            this.laEditBox.ComplexSpaceSeparator = false;
            this.laEditBox.ComplexUnitOnEnd = false;
            this.laEditBox.CorrectValue = "";
            this.laEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Real;
            this.laEditBox.Epsilon = 0D;
            this.laEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.laEditBox, "laEditBox");
            this.laEditBox.MaxTokens = 0;
            this.laEditBox.MinTokens = 0;
            this.laEditBox.Name = "laEditBox";
            this.laEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
            this.laEditBox.OriginalTextOnEnter = true;
            this.laEditBox.RangeMax = 0D;
            this.laEditBox.RangeMin = 0D;
            this.laEditBox.RememberCorrect = true;
            this.laEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Auto;
            this.laEditBox.RoundingIncrement = 1E-08D;
            this.laEditBox.Separator = ".";
            // 
            // BoltsGroupBox
            // 
            BoltsGroupBox.Controls.Add(this.pIndexLabel);
            BoltsGroupBox.Controls.Add(this.ehIndexLabel);
            BoltsGroupBox.Controls.Add(this.nbIndexLabel);
            BoltsGroupBox.Controls.Add(this.DistanceLabel);
            BoltsGroupBox.Controls.Add(this.pEditBox);
            BoltsGroupBox.Controls.Add(this.ehEditBox);
            BoltsGroupBox.Controls.Add(this.nbEditBox);
            BoltsGroupBox.Controls.Add(this.SpacingLabel);
            BoltsGroupBox.Controls.Add(this.NumberLabel);
            BoltsGroupBox.Controls.Add(this.GradeComboBox);
            BoltsGroupBox.Controls.Add(this.DiameterComboBox);
            BoltsGroupBox.Controls.Add(this.GradeLabel);
            BoltsGroupBox.Controls.Add(this.DiameterLabel);
            resources.ApplyResources(BoltsGroupBox, "BoltsGroupBox");
            BoltsGroupBox.Name = "BoltsGroupBox";
            BoltsGroupBox.TabStop = false;
            // 
            // pIndexLabel
            // 
            this.pIndexLabel.IndexCoeff = 0.9;
            this.pIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.pIndexLabel, "pIndexLabel");
            this.pIndexLabel.Name = "pIndexLabel";
            // 
            // ehIndexLabel
            // 
            this.ehIndexLabel.IndexCoeff = 0.9;
            this.ehIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.ehIndexLabel, "ehIndexLabel");
            this.ehIndexLabel.Name = "ehIndexLabel";
            // 
            // nbIndexLabel
            // 
            this.nbIndexLabel.IndexCoeff = 0.9;
            this.nbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.nbIndexLabel, "nbIndexLabel");
            this.nbIndexLabel.Name = "nbIndexLabel";
            // 
            // DistanceLabel
            // 
            resources.ApplyResources(this.DistanceLabel, "DistanceLabel");
            this.DistanceLabel.Name = "DistanceLabel";
            // 
            // pEditBox
            // 
            this.pEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.pEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.pEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.pEditBox.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.pEditBox.Complex = false;
            this.pEditBox.ComplexSpaceSeparator = false;
            this.pEditBox.ComplexUnitOnEnd = false;
            this.pEditBox.CorrectValue = "";
            this.pEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Real;
            this.pEditBox.Epsilon = 0D;
            this.pEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.pEditBox, "pEditBox");
            this.pEditBox.MaxTokens = 0;
            this.pEditBox.MinTokens = 0;
            this.pEditBox.Name = "pEditBox";
            this.pEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
            this.pEditBox.OriginalTextOnEnter = true;
            this.pEditBox.RangeMax = 0D;
            this.pEditBox.RangeMin = 0D;
            this.pEditBox.RememberCorrect = true;
            this.pEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Auto;
            this.pEditBox.RoundingIncrement = 1E-08D;
            this.pEditBox.Separator = ".";
            // 
            // ehEditBox
            // 
            this.ehEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.ehEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.ehEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.ehEditBox.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.ehEditBox.Complex = false;
            this.ehEditBox.ComplexSpaceSeparator = false;
            this.ehEditBox.ComplexUnitOnEnd = false;
            this.ehEditBox.CorrectValue = "";
            this.ehEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Real;
            this.ehEditBox.Epsilon = 0D;
            this.ehEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.ehEditBox, "ehEditBox");
            this.ehEditBox.MaxTokens = 0;
            this.ehEditBox.MinTokens = 0;
            this.ehEditBox.Name = "ehEditBox";
            this.ehEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
            this.ehEditBox.OriginalTextOnEnter = true;
            this.ehEditBox.RangeMax = 0D;
            this.ehEditBox.RangeMin = 0D;
            this.ehEditBox.RememberCorrect = true;
            this.ehEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Auto;
            this.ehEditBox.RoundingIncrement = 1E-08D;
            this.ehEditBox.Separator = ".";
            // 
            // nbEditBox
            // 
            this.nbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.nbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.nbEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.nbEditBox.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.nbEditBox.Complex = false;
            this.nbEditBox.ComplexSpaceSeparator = false;
            this.nbEditBox.ComplexUnitOnEnd = false;
            this.nbEditBox.CorrectValue = "";
            this.nbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Real;
            this.nbEditBox.Epsilon = 0D;
            this.nbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.nbEditBox, "nbEditBox");
            this.nbEditBox.MaxTokens = 0;
            this.nbEditBox.MinTokens = 0;
            this.nbEditBox.Name = "nbEditBox";
            this.nbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
            this.nbEditBox.OriginalTextOnEnter = true;
            this.nbEditBox.RangeMax = 0D;
            this.nbEditBox.RangeMin = 0D;
            this.nbEditBox.RememberCorrect = true;
            this.nbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Auto;
            this.nbEditBox.RoundingIncrement = 1E-08D;
            this.nbEditBox.Separator = ".";
            // 
            // SpacingLabel
            // 
            resources.ApplyResources(this.SpacingLabel, "SpacingLabel");
            this.SpacingLabel.Name = "SpacingLabel";
            // 
            // NumberLabel
            // 
            resources.ApplyResources(this.NumberLabel, "NumberLabel");
            this.NumberLabel.Name = "NumberLabel";
            // 
            // GradeComboBox
            // 
            this.GradeComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.GradeComboBox, "GradeComboBox");
            this.GradeComboBox.Name = "GradeComboBox";
            // 
            // DiameterComboBox
            // 
            this.DiameterComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.DiameterComboBox, "DiameterComboBox");
            this.DiameterComboBox.Name = "DiameterComboBox";
            // 
            // GradeLabel
            // 
            resources.ApplyResources(this.GradeLabel, "GradeLabel");
            this.GradeLabel.Name = "GradeLabel";
            // 
            // DiameterLabel
            // 
            resources.ApplyResources(this.DiameterLabel, "DiameterLabel");
            this.DiameterLabel.Name = "DiameterLabel";
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAngles();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(BoltsGroupBox);
            this.Controls.Add(AngleGroupBox);
            this.Name = "UsrCtrlAngles";
            AngleGroupBox.ResumeLayout(false);
            AngleGroupBox.PerformLayout();
            BoltsGroupBox.ResumeLayout(false);
            BoltsGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.pictureBox).EndInit();
            ResumeLayout(false);

        }
        #endregion
    }
}
