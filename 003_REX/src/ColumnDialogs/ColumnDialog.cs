/*
 * Edits the main column of a steel column-base joint: the section dimensions h, b, tw, tf and r, a
 * preview picture, and a panel of stiffener or pinned-base options. Robot and code-independent
 * (Revit) variants each add their own element panel and then call shared _Common methods.
 * SetDialog_Common copies ThisData.Column.Dimens into the edit boxes through DFM, and
 * SetData_Common copies them back. The pinned-column query decides which options panel
 * SetLayout_Common shows. That panel's change events re-run UpdateSectionImage, the end-plate
 * picture update and UpdateFieldStates, so the preview and enabled fields follow each edit.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using REX.Common;
using REX.Common.Robot.Components;
using RobotOM;
using Autodesk.REX.Controls.Common;
using REX.DSteelConnColumnB.Resources.Dialogs.Revit;
using REX.DSteelConnColumnB.Properties;
using ConnectionEditing;
using ColumnBaseJoint;
using ColumnBaseTypeUi;
using SteelConnectionColumn.Ui;
using ControlUnitHelpers;
using RobotIntegration;
using BaseStiffTypesParams = REX.DSteelConnColumnB.Data.BaseStiffTypesParams;
using SectionShapeTypeParams = REX.DSteelConnColumnB.Data.SectionShapeTypeParams;
using ColumnBaseType = REX.DSteelConnColumnB.Data.ColumnBaseType;

namespace ColumnDialogs
{
  internal class ColumnDialog : ConnectionEditorControl
  {
    /// <summary>
    /// Query key answered by Query_Revit and Query_Robot; SetLayout_Common uses the answer to
    /// choose between the pinned panel and the stiffener panel.
    /// </summary>
    private const string QUERY_PIN_COLUMN = "isColumnPinned";
    /// <summary>
    /// Smallest base-unit value the dimension edit boxes accept. Zero and negative dimensions fall
    /// below it.
    /// </summary>
    private const double EPS_MIN_DIST = 1e-12;
    /// <summary>
    /// Compared with the numeric value of ThisData.Global.code in UpdateSectionImage, together with
    /// CODE_CM66_ADD.
    /// </summary>
    private const int CODE_CM66 = 514;
    private const int CODE_CM66_ADD = 515;

    private System.ComponentModel.IContainer components;
    private Autodesk.REX.Controls.REXPictureBox pictureBox;
    private System.Windows.Forms.GroupBox ColumnGroupBox;
    private REX.Common.Engine.Controls.REXIndexLabel rcIndexLabel;
    private System.Windows.Forms.Label RadiusLabel;
    private Autodesk.REX.Controls.REXEditBox rcEditBox;
    private REX.Common.Engine.Controls.REXIndexLabel twcIndexLabel;
    private System.Windows.Forms.Label WebLabel;
    private Autodesk.REX.Controls.REXEditBox twcEditBox;
    private REX.Common.Engine.Controls.REXIndexLabel tfcIndexLabel;
    private System.Windows.Forms.Label FlangeLabel;
    private Autodesk.REX.Controls.REXEditBox tfcEditBox;
    private REX.Common.Engine.Controls.REXIndexLabel bfcIndexLabel;
    private System.Windows.Forms.Label WidthLabel;
    private Autodesk.REX.Controls.REXEditBox bfcEditBox;
    private REX.Common.Engine.Controls.REXIndexLabel hcIndexLabel;
    private Autodesk.REX.Controls.REXEditBox hcEditBox;
    private System.Windows.Forms.Label HeightLabel;
    private System.Windows.Forms.Panel jointNoNamePanel;
    public System.Windows.Forms.Panel ElemPanel;
    public UserControlRobotElemWithLabels RobotElemWithLabels;
    private System.Windows.Forms.Panel StiffenersTypePanel;
    /// <summary>
    /// Created only by InitializeControl_Robot; on the code-independent path it stays null and its
    /// host panel is removed.
    /// </summary>
    private UserControlJointNoName jointNoName;
    /// <summary>
    /// Created lazily by SetLayout_Common the first time the column is pinned, and reused
    /// afterwards so its event handlers are attached only once.
    /// </summary>
    private BaseTypePinnControl pinnedColumnGui;
    /// <summary>
    /// Counterpart of pinnedColumnGui for non-pinned bases, created and wired the same way.
    /// </summary>
    private BaseStiffenersPanel baseStiffnessGui;
    /// <summary>
    /// Created only by InitializeControl_CodeIndependent, so SetData_Revit checks it for null.
    /// </summary>
    private UserControlRevitElem elemPanelRevit;

    public ColumnDialog(REXExtension Ext)
      : base(Ext)
    {
      InitializeComponent();
      base.InitializeControl();
    }        
    
    protected override void Dispose(bool disposing)
    {
      // Designer components are released only on an explicit Dispose; the base class then releases
      // the rest.
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
    
    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ColumnDialog));
        this.ColumnGroupBox = new System.Windows.Forms.GroupBox();
        this.rcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
        this.RadiusLabel = new System.Windows.Forms.Label();
        this.rcEditBox = new Autodesk.REX.Controls.REXEditBox();
        this.twcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
        this.WebLabel = new System.Windows.Forms.Label();
        this.twcEditBox = new Autodesk.REX.Controls.REXEditBox();
        this.tfcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
        this.FlangeLabel = new System.Windows.Forms.Label();
        this.tfcEditBox = new Autodesk.REX.Controls.REXEditBox();
        this.bfcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
        this.WidthLabel = new System.Windows.Forms.Label();
        this.bfcEditBox = new Autodesk.REX.Controls.REXEditBox();
        this.hcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
        this.hcEditBox = new Autodesk.REX.Controls.REXEditBox();
        this.HeightLabel = new System.Windows.Forms.Label();
        this.ElemPanel = new System.Windows.Forms.Panel();
        this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
        this.jointNoNamePanel = new System.Windows.Forms.Panel();
        this.StiffenersTypePanel = new System.Windows.Forms.Panel();
        this.ColumnGroupBox.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
        this.SuspendLayout();
        // 
        // ColumnGroupBox
        // 
        this.ColumnGroupBox.Controls.Add(this.rcIndexLabel);
        this.ColumnGroupBox.Controls.Add(this.RadiusLabel);
        this.ColumnGroupBox.Controls.Add(this.rcEditBox);
        this.ColumnGroupBox.Controls.Add(this.twcIndexLabel);
        this.ColumnGroupBox.Controls.Add(this.WebLabel);
        this.ColumnGroupBox.Controls.Add(this.twcEditBox);
        this.ColumnGroupBox.Controls.Add(this.tfcIndexLabel);
        this.ColumnGroupBox.Controls.Add(this.FlangeLabel);
        this.ColumnGroupBox.Controls.Add(this.tfcEditBox);
        this.ColumnGroupBox.Controls.Add(this.bfcIndexLabel);
        this.ColumnGroupBox.Controls.Add(this.WidthLabel);
        this.ColumnGroupBox.Controls.Add(this.bfcEditBox);
        this.ColumnGroupBox.Controls.Add(this.hcIndexLabel);
        this.ColumnGroupBox.Controls.Add(this.hcEditBox);
        this.ColumnGroupBox.Controls.Add(this.HeightLabel);
        resources.ApplyResources(this.ColumnGroupBox, "ColumnGroupBox");
        this.ColumnGroupBox.Name = "ColumnGroupBox";
        this.ColumnGroupBox.TabStop = false;
        // 
        // rcIndexLabel
        // 
        this.rcIndexLabel.IndexCoeff = 0.9D;
        this.rcIndexLabel.LeftAlign = false;
        resources.ApplyResources(this.rcIndexLabel, "rcIndexLabel");
        this.rcIndexLabel.Name = "rcIndexLabel";
        // 
        // RadiusLabel
        // 
        resources.ApplyResources(this.RadiusLabel, "RadiusLabel");
        this.RadiusLabel.Name = "RadiusLabel";
        // 
        // rcEditBox
        // 
        this.rcEditBox.BackColor = System.Drawing.SystemColors.Window;
        this.rcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
        this.rcEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
        this.rcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
        this.rcEditBox.Complex = false;
        this.rcEditBox.ComplexSpaceSeparator = false;
        this.rcEditBox.ComplexUnitOnEnd = false;
        this.rcEditBox.CorrectValue = "";
        this.rcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.LENGTH;
        resources.ApplyResources(this.rcEditBox, "rcEditBox");
        this.rcEditBox.Epsilon = 0D;
        this.rcEditBox.InvalidCharacters = "";
        this.rcEditBox.MaxTokens = 0;
        this.rcEditBox.MinTokens = 0;
        this.rcEditBox.Name = "rcEditBox";
        this.rcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
        this.rcEditBox.OriginalTextOnEnter = true;
        this.rcEditBox.RangeMax = 0D;
        this.rcEditBox.RangeMin = 0D;
        this.rcEditBox.RememberCorrect = true;
        this.rcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.SomeShort;
        this.rcEditBox.RoundingIncrement = 1E-08D;
        this.rcEditBox.Separator = ".";
        // 
        // twcIndexLabel
        // 
        this.twcIndexLabel.IndexCoeff = 0.9D;
        this.twcIndexLabel.LeftAlign = false;
        resources.ApplyResources(this.twcIndexLabel, "twcIndexLabel");
        this.twcIndexLabel.Name = "twcIndexLabel";
        // 
        // WebLabel
        // 
        resources.ApplyResources(this.WebLabel, "WebLabel");
        this.WebLabel.Name = "WebLabel";
        // 
        // twcEditBox
        // 
        this.twcEditBox.BackColor = System.Drawing.SystemColors.Window;
        this.twcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
        this.twcEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
        this.twcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
        this.twcEditBox.Complex = false;
        this.twcEditBox.ComplexSpaceSeparator = false;
        this.twcEditBox.ComplexUnitOnEnd = false;
        this.twcEditBox.CorrectValue = "";
        this.twcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.LENGTH;
        resources.ApplyResources(this.twcEditBox, "twcEditBox");
        this.twcEditBox.Epsilon = 0D;
        this.twcEditBox.InvalidCharacters = "";
        this.twcEditBox.MaxTokens = 0;
        this.twcEditBox.MinTokens = 0;
        this.twcEditBox.Name = "twcEditBox";
        this.twcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
        this.twcEditBox.OriginalTextOnEnter = true;
        this.twcEditBox.RangeMax = 0D;
        this.twcEditBox.RangeMin = 0D;
        this.twcEditBox.RememberCorrect = true;
        this.twcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.SomeShort;
        this.twcEditBox.RoundingIncrement = 1E-08D;
        this.twcEditBox.Separator = ".";
        // 
        // tfcIndexLabel
        // 
        this.tfcIndexLabel.IndexCoeff = 0.9D;
        this.tfcIndexLabel.LeftAlign = false;
        resources.ApplyResources(this.tfcIndexLabel, "tfcIndexLabel");
        this.tfcIndexLabel.Name = "tfcIndexLabel";
        // 
        // FlangeLabel
        // 
        resources.ApplyResources(this.FlangeLabel, "FlangeLabel");
        this.FlangeLabel.Name = "FlangeLabel";
        // 
        // tfcEditBox
        // 
        this.tfcEditBox.BackColor = System.Drawing.SystemColors.Window;
        this.tfcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
        this.tfcEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
        this.tfcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
        this.tfcEditBox.Complex = false;
        this.tfcEditBox.ComplexSpaceSeparator = false;
        this.tfcEditBox.ComplexUnitOnEnd = false;
        this.tfcEditBox.CorrectValue = "";
        this.tfcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.LENGTH;
        resources.ApplyResources(this.tfcEditBox, "tfcEditBox");
        this.tfcEditBox.Epsilon = 0D;
        this.tfcEditBox.InvalidCharacters = "";
        this.tfcEditBox.MaxTokens = 0;
        this.tfcEditBox.MinTokens = 0;
        this.tfcEditBox.Name = "tfcEditBox";
        this.tfcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
        this.tfcEditBox.OriginalTextOnEnter = true;
        this.tfcEditBox.RangeMax = 0D;
        this.tfcEditBox.RangeMin = 0D;
        this.tfcEditBox.RememberCorrect = true;
        this.tfcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.SomeShort;
        this.tfcEditBox.RoundingIncrement = 1E-08D;
        this.tfcEditBox.Separator = ".";
        // 
        // bfcIndexLabel
        // 
        this.bfcIndexLabel.IndexCoeff = 0.9D;
        this.bfcIndexLabel.LeftAlign = false;
        resources.ApplyResources(this.bfcIndexLabel, "bfcIndexLabel");
        this.bfcIndexLabel.Name = "bfcIndexLabel";
        // 
        // WidthLabel
        // 
        resources.ApplyResources(this.WidthLabel, "WidthLabel");
        this.WidthLabel.Name = "WidthLabel";
        // 
        // bfcEditBox
        // 
        this.bfcEditBox.BackColor = System.Drawing.SystemColors.Window;
        this.bfcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
        this.bfcEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
        this.bfcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
        this.bfcEditBox.Complex = false;
        this.bfcEditBox.ComplexSpaceSeparator = false;
        this.bfcEditBox.ComplexUnitOnEnd = false;
        this.bfcEditBox.CorrectValue = "";
        this.bfcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.LENGTH;
        resources.ApplyResources(this.bfcEditBox, "bfcEditBox");
        this.bfcEditBox.Epsilon = 0D;
        this.bfcEditBox.InvalidCharacters = "";
        this.bfcEditBox.MaxTokens = 0;
        this.bfcEditBox.MinTokens = 0;
        this.bfcEditBox.Name = "bfcEditBox";
        this.bfcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
        this.bfcEditBox.OriginalTextOnEnter = true;
        this.bfcEditBox.RangeMax = 0D;
        this.bfcEditBox.RangeMin = 0D;
        this.bfcEditBox.RememberCorrect = true;
        this.bfcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.SomeShort;
        this.bfcEditBox.RoundingIncrement = 1E-08D;
        this.bfcEditBox.Separator = ".";
        // 
        // hcIndexLabel
        // 
        this.hcIndexLabel.IndexCoeff = 0.9D;
        this.hcIndexLabel.LeftAlign = false;
        resources.ApplyResources(this.hcIndexLabel, "hcIndexLabel");
        this.hcIndexLabel.Name = "hcIndexLabel";
        // 
        // hcEditBox
        // 
        this.hcEditBox.BackColor = System.Drawing.SystemColors.Window;
        this.hcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
        this.hcEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
        this.hcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
        this.hcEditBox.Complex = false;
        this.hcEditBox.ComplexSpaceSeparator = false;
        this.hcEditBox.ComplexUnitOnEnd = false;
        this.hcEditBox.CorrectValue = "";
        this.hcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.LENGTH;
        resources.ApplyResources(this.hcEditBox, "hcEditBox");
        this.hcEditBox.Epsilon = 0D;
        this.hcEditBox.InvalidCharacters = "";
        this.hcEditBox.MaxTokens = 0;
        this.hcEditBox.MinTokens = 0;
        this.hcEditBox.Name = "hcEditBox";
        this.hcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ReadOnly;
        this.hcEditBox.OriginalTextOnEnter = true;
        this.hcEditBox.RangeMax = 0D;
        this.hcEditBox.RangeMin = 0D;
        this.hcEditBox.RememberCorrect = true;
        this.hcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.SomeShort;
        this.hcEditBox.RoundingIncrement = 1E-08D;
        this.hcEditBox.Separator = ".";
        // 
        // HeightLabel
        // 
        resources.ApplyResources(this.HeightLabel, "HeightLabel");
        this.HeightLabel.Name = "HeightLabel";
        // 
        // ElemPanel
        // 
        resources.ApplyResources(this.ElemPanel, "m_ElemPanel");
        this.ElemPanel.Name = "m_ElemPanel";
        // 
        // pictureBox
        // 
        this.pictureBox.BackColor = System.Drawing.Color.White;
        this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        this.pictureBox.Image = global::REX.DSteelConnColumnB.Properties.Resources.BmpColumnWithoutStiffsI();
        resources.ApplyResources(this.pictureBox, "pictureBox");
        this.pictureBox.Name = "pictureBox";
        this.pictureBox.TabStop = false;
        // 
        // jointNoNamePanel
        // 
        resources.ApplyResources(this.jointNoNamePanel, "jointNoNamePanel");
        this.jointNoNamePanel.Name = "jointNoNamePanel";
        // 
        // StiffenersTypePanel
        // 
        resources.ApplyResources(this.StiffenersTypePanel, "StiffenersTypePanel");
        this.StiffenersTypePanel.Name = "StiffenersTypePanel";
        // 
        // ColumnDialog
        // 
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.ElemPanel);
        this.Controls.Add(this.StiffenersTypePanel);
        this.Controls.Add(this.jointNoNamePanel);
        this.Controls.Add(this.ColumnGroupBox);
        this.Controls.Add(this.pictureBox);
        this.Name = "UsrCtrlColumn";
        this.ColumnGroupBox.ResumeLayout(false);
        this.ColumnGroupBox.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
        this.ResumeLayout(false);

    }

    #endregion
    
    #region Helper methods
    
    /// <summary>
    /// Returns the joint number and name control.
    /// </summary>
    /// <returns></returns>
    public UserControlJointNoName GetJointNoName()
    {
      // Returns null on the code-independent path, because only InitializeControl_Robot assigns
      // this field.
      return this.jointNoName;
    }
    
    /// <summary>
    ///   Metoda nastavi obrazek odpovidajici zvolenemu typu tuhosti
    /// </summary>
    public void UpdateSectionImage()
    {
      // Angle pin completion takes priority over every other setting. Otherwise the stiffener type
      // picks the picture family and the section shape picks the variant within it.
      switch (ThisData.BaseStiffTypes.pinnCompl)
      {
        case BaseStiffTypesParams.PinnCompls.angles:
          pictureBox.Image = Resources.BmpColumnAngles();
          break;
        case BaseStiffTypesParams.PinnCompls.none:
        case BaseStiffTypesParams.PinnCompls.welds:
        default:
          switch (ThisData.BaseStiffTypes.stiffType)
          {
            case BaseStiffTypesParams.StiffTypes.none:
              // A shape other than I, O or R matches no case here, so the previous picture stays.
              switch (ThisData.SectionShapeType.sectionShapeType)
              {
                case SectionShapeTypeParams.SectionShapeType.I:
                  pictureBox.Image = Resources.BmpColumnWithoutStiffsI();
                  break;
                case SectionShapeTypeParams.SectionShapeType.O:
                  pictureBox.Image = Resources.BmpColumnWithoutStiffsO();
                  break;
                case SectionShapeTypeParams.SectionShapeType.R:
                  pictureBox.Image = Resources.BmpColumnWithoutStiffsR();
                  break;
              }
              break;
            case BaseStiffTypesParams.StiffTypes.simple:
              // Under either CM66 code with a pinned Robot joint, simple stiffeners show the
              // diagonal CM66 picture whatever the section shape.
              if (((int)ThisData.Global.code == CODE_CM66_ADD || (int)ThisData.Global.code == CODE_CM66) &&
                  ((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetJointKind() == ColumnBaseConnection.JointKind.Pinned)
              {
                pictureBox.Image = Resources.BmpColumnCm66LRdiag();
              }
              else
              {
                // With an upper plate, each of the three shapes gets the same I-section plate
                // picture.
                if(ThisData.BaseStiffTypes.isUpperPlate)
                switch (ThisData.SectionShapeType.sectionShapeType)
                {
                  case SectionShapeTypeParams.SectionShapeType.I:
                    pictureBox.Image = Resources.BmpColumnSimpleStiffsPlateI();
                    break;
                  case SectionShapeTypeParams.SectionShapeType.O:
                    pictureBox.Image = Resources.BmpColumnSimpleStiffsPlateI();
                    break;
                  case SectionShapeTypeParams.SectionShapeType.R:
                    pictureBox.Image = Resources.BmpColumnSimpleStiffsPlateI();
                    break;
                }
                  else
                switch (ThisData.SectionShapeType.sectionShapeType)
                {
                case SectionShapeTypeParams.SectionShapeType.I:
                  pictureBox.Image = Resources.BmpColumnSimpleStiffsI();
                  break;
                case SectionShapeTypeParams.SectionShapeType.O:
                  pictureBox.Image = Resources.BmpColumnSimpleStiffsO();
                  break;
                case SectionShapeTypeParams.SectionShapeType.R:
                  pictureBox.Image = Resources.BmpColumnSimpleStiffsR();
                  break;
                }
              }
              break;
            case BaseStiffTypesParams.StiffTypes.trapezoid:
              if (ThisData.BaseStiffTypes.isUpperPlate)
              {
                pictureBox.Image = Resources.BmpColumnTrapezoidStiffsPlateI();
                break;
              }
              else
              {
                switch (ThisData.SectionShapeType.sectionShapeType)
                {
                  case SectionShapeTypeParams.SectionShapeType.R:
                    pictureBox.Image = Resources.BmpColumnTrapezoidStiffsR();
                    break;
                  case SectionShapeTypeParams.SectionShapeType.I:
                  case SectionShapeTypeParams.SectionShapeType.O:
                  default:
                    pictureBox.Image = Resources.BmpColumnTrapezoidStiffsI();
                    break;
                }
              }
              break;
            case BaseStiffTypesParams.StiffTypes.complex:
              pictureBox.Image = Resources.BmpColumnComplex();
              break;
          }
          break;
      }
    }

    /// <summary>
    /// Enables or disables the dimension inputs that the section shape doesn't use. The edit boxes
    /// are not disabled directly; their OnDisableAction switches between ReadOnly and Disabled. For
    /// O, flange, radius and width are all turned off, leaving height and web. For R, only flange
    /// and radius are turned off.
    /// </summary>
    public void UpdateFieldStates()
    {
      //all controls with shape variable
      if (ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.I)
      {
        FlangeLabel.Enabled = true;
        tfcIndexLabel.Enabled = true;
        tfcEditBox.OnDisableAction = EOnDisable.ReadOnly;

        RadiusLabel.Enabled = true;
        rcIndexLabel.Enabled = true;
        rcEditBox.OnDisableAction = EOnDisable.ReadOnly;
      }
      else
      {
        FlangeLabel.Enabled = false;
        tfcIndexLabel.Enabled = false;
        tfcEditBox.OnDisableAction = EOnDisable.Disabled;

        RadiusLabel.Enabled = false;
        rcIndexLabel.Enabled = false;
        rcEditBox.OnDisableAction = EOnDisable.Disabled;
      }

      if (ThisData.SectionShapeType.sectionShapeType == SectionShapeTypeParams.SectionShapeType.O)
      {
        WidthLabel.Enabled = false;
        bfcIndexLabel.Enabled = false;
        bfcEditBox.OnDisableAction = EOnDisable.Disabled;
      }
      else
      {
        WidthLabel.Enabled = true;
        bfcIndexLabel.Enabled = true;
        bfcEditBox.OnDisableAction = EOnDisable.ReadOnly;
      }
    }

    #endregion

    protected override void InitializeControl_CodeIndependent()
    {
      // The joint number and name panel has no content outside Robot, so it is taken out of the
      // layout.
      Controls.Remove(jointNoNamePanel);
      elemPanelRevit = new UserControlRevitElem(ThisMainExtension,
        UserControlRevitElem.ElemType.MAIN);
      ElemPanel.Controls.Add(elemPanelRevit);
      elemPanelRevit.Dock = DockStyle.Fill;
      // The Revit element panel is shown disabled.
      elemPanelRevit.Enabled = false;
    }

    protected override void InitializeControl_Robot()
    {
      jointNoName = new UserControlJointNoName(ThisExtension);
      this.jointNoNamePanel.Controls.Add(jointNoName);
      jointNoName.Dock = DockStyle.Fill;
      // The Robot element control is bound to the column component type.
      RobotElemWithLabels = new UserControlRobotElemWithLabels(ThisExtension,
        IRJointComponentType.I_COLUMN);
      this.ElemPanel.Controls.Add(RobotElemWithLabels);
      RobotElemWithLabels.Dock = DockStyle.Fill;
    }

    protected override void SetLayout_Common()
    {
      bool pinColumn = false;

      // A null answer, returned for any query the Query_ overrides don't handle, leaves pinColumn
      // false, so the stiffener panel is shown.
      object result = Query(QUERY_PIN_COLUMN);
      if (result != null)
      {
        pinColumn = (bool)result;
      }

      // Clearing first keeps only one of the two options panels in the host at a time.
      this.StiffenersTypePanel.Controls.Clear();

      if (pinColumn)
      {
        // The null check makes repeated layouts reuse the same instance instead of stacking
        // duplicate LayoutChanged handlers.
        if (pinnedColumnGui == null)
        {
          pinnedColumnGui =
            new BaseTypePinnControl(ThisExtension);
          pinnedColumnGui.Location = new Point(0, 0);
          // The order of the handlers is the order of refresh: preview picture, then end-plate
          // picture, then field states.
          pinnedColumnGui.LayoutChanged += UpdateSectionImage;
          pinnedColumnGui.LayoutChanged += ((ColumnBaseExtension)ThisExtension).EndPlate.UpdatePicture;
          pinnedColumnGui.LayoutChanged += UpdateFieldStates;
        }

        StiffenersTypePanel.Controls.Add(pinnedColumnGui);
        pinnedColumnGui.SetLayout();
      }
      else
      {
        if (baseStiffnessGui == null)
        {
          baseStiffnessGui =
            new BaseStiffenersPanel(ThisExtension);
          baseStiffnessGui.Location = new Point(0, 0);
          baseStiffnessGui.StiffenersChanged += UpdateSectionImage;
          baseStiffnessGui.StiffenersChanged += ((ColumnBaseExtension)ThisExtension).EndPlate.UpdatePicture;
          baseStiffnessGui.StiffenersChanged += UpdateFieldStates;
        }
        StiffenersTypePanel.Controls.Add(baseStiffnessGui);
        baseStiffnessGui.SetLayout();
      }

      // Unit names are applied before the edit boxes are registered as length fields with the
      // minimum below.
      ControlExtensions.ApplyUnitNamesToUserControl(ThisExtension, this);
      REX.Common.REXUnits.EnumUnits length = REX.Common.REXUnits.EnumUnits.LENGTH_UNITS_ID;
      DFM.AddUnitObject(hcEditBox, length, 1);
      DFM.AddUnitObject(bfcEditBox, length, 1);
      DFM.AddUnitObject(twcEditBox, length, 1);
      DFM.AddUnitObject(tfcEditBox, length, 1);
      DFM.AddUnitObject(rcEditBox, length, 1);
      // The minimum applies in base units, so it holds whatever display unit the user picks.
      DFM.SetBaseMinValue(hcEditBox, true, EPS_MIN_DIST);
      DFM.SetBaseMinValue(bfcEditBox, true, EPS_MIN_DIST);
      DFM.SetBaseMinValue(twcEditBox, true, EPS_MIN_DIST);
      DFM.SetBaseMinValue(tfcEditBox, true, EPS_MIN_DIST);
      DFM.SetBaseMinValue(rcEditBox, true, EPS_MIN_DIST);
    }

    protected override void SetLayout_Robot()
    {
      // The joint number and name control must exist here, which only InitializeControl_Robot
      // guarantees.
      jointNoName.SetLayout();

      // ApplyRadiusAndShowDialog is passed as the callback for section binding.
      RobotElemWithLabels.BindSection(ThisData.Column, ApplyRadiusAndShowDialog);
      SetLayout_Common();
    }

    protected override void SetLayout_CodeIndependent()
    {
      elemPanelRevit.SetLayout();

      SetLayout_Common();
    }

    /// <summary>
    /// Sets anchorage spacing to half the column height and then re-runs the base SetDialog so all
    /// fields show the new data. For example, a height of 0.3 gives a spacing of 0.15.
    /// </summary>
    public void ApplyRadiusAndShowDialog()
    {
      ((ColumnBaseExtension)ThisExtension).Anchorage.SetMSpacing(ThisData.Column.Dimens.h / 2);
      base.SetDialog();
    }

    protected override void SetDialog_Common()
    {
      // Values go in through DFM in base units; DFM handles conversion to the display unit.
      DFM.SetDataBase(hcEditBox, ThisData.Column.Dimens.h);
      DFM.SetDataBase(bfcEditBox, ThisData.Column.Dimens.b);
      DFM.SetDataBase(twcEditBox, ThisData.Column.Dimens.tw);
      DFM.SetDataBase(tfcEditBox, ThisData.Column.Dimens.tf);
      DFM.SetDataBase(rcEditBox, ThisData.Column.Dimens.r);
      // The picture is refreshed after the dimensions are written, so it reflects the current
      // stiffener and shape data.
      UpdateSectionImage();
    }

    /// <summary>
    /// Dialog setting
    /// </summary>
    protected override void SetDialog_Robot()
    {
      // Common fields are filled before the joint control, the profile and the stiffener and
      // anchorage refresh.
      SetDialog_Common();
      jointNoName.SetDialog();
      // Only interface type 4 pushes the Robot base profile and connection info into the element
      // control.
      if (ThisMainExtension.IsInterfaceType4)
        RobotElemWithLabels.SetJointProfile(((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetBaseProfile(), ((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetConnectionInfo());
      ((ColumnBaseExtension)ThisExtension).Stiffeners.RefreshAll();
      ((ColumnBaseExtension)ThisExtension).Anchorage.RefreshAll();

      // This uses the same joint-kind test as Query_Robot, so it reaches the panel that
      // SetLayout_Common created. Neither panel is null-checked here, so SetLayout must run first.
      if (((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetJointKind() == ColumnBaseConnection.JointKind.Pinned)
      {
        pinnedColumnGui.RefreshControlVisibility();
        pinnedColumnGui.SetDialog();
      }
      else
      {
        baseStiffnessGui.UpdateTrapezoidAvailability();
        baseStiffnessGui.SetDialog();
      }
    }

    /// <summary>
    /// Dialog setting
    /// </summary>
    protected override void SetDialog_CodeIndependent()
    {
      SetDialog_Common();
      ThisMainExtension.Stiffeners.RefreshAll();
      ThisMainExtension.Anchorage.RefreshAll();

      // This matches Query_Revit's test for the same reason; the chosen panel must already exist
      // from SetLayout_Common.
      if (ThisData.Global.columnBaseType == ColumnBaseType.PINNED)
      {
        pinnedColumnGui.RefreshControlVisibility();
        pinnedColumnGui.SetDialog();
      }
      else
      {
        baseStiffnessGui.UpdateTrapezoidAvailability();
        baseStiffnessGui.SetDialog();
      }
      
      elemPanelRevit.SetDialog();
    }

    protected override void SetData_Common()
    {
      // Without DFM, the edit boxes can't be read, so the dimensions are left unchanged.
      if (DFM != null)
      {
        ThisData.Column.Dimens.h = DFM.GetDataBase(hcEditBox);
        ThisData.Column.Dimens.b = DFM.GetDataBase(bfcEditBox);
        ThisData.Column.Dimens.tw = DFM.GetDataBase(twcEditBox);
        ThisData.Column.Dimens.tf = DFM.GetDataBase(tfcEditBox);
        ThisData.Column.Dimens.r = DFM.GetDataBase(rcEditBox);
      }
    }

    protected override void SetData_Robot()
    {
      // Sub-controls write their data before the column dimensions are read back from the edit
      // boxes.
      jointNoName.SetData();
      RobotElemWithLabels.SetData();

      // The panel is chosen by joint kind to match SetLayout_Common. The unchosen panel may still
      // be null, which is why it is never touched.
      if (ThisMainExtension.RobotFactoryAccess.GetJointKind() == ColumnBaseConnection.JointKind.Pinned)
      {
        pinnedColumnGui.SetData();
      }
      else
      {
         baseStiffnessGui.SetData();
      }

      SetData_Common();
    }

    protected override void SetData_Revit()
    {
      // Each panel is null-checked because SetData_Revit may run before the matching panel has
      // been created.
      if (ThisData.Global.columnBaseType == ColumnBaseType.PINNED)
      {
        if (pinnedColumnGui != null)
        {
          pinnedColumnGui.SetData();
        }
      }
      else if (baseStiffnessGui != null)
      {
        baseStiffnessGui.SetData();
      }
      if (elemPanelRevit != null)
        elemPanelRevit.SetData();
      SetData_Common();
    }

    protected override object Query_Revit(string query, params object[] args)
    {
      switch (query)
      {
        case QUERY_PIN_COLUMN:
          // True only for the PINNED base type.
          return ThisData.Global.columnBaseType == ColumnBaseType.PINNED;
      }
      return null;
    }

    protected override object Query_Robot(string query, params object[] args)
    {
      switch (query)
      {
        case QUERY_PIN_COLUMN:
          // The Robot path asks the Robot joint for its kind rather than reading
          // ThisData.Global.columnBaseType.
          return ColumnBaseConnection.JointKind.Pinned == ((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetJointKind();
      }
      return null;
    }
  }
}
