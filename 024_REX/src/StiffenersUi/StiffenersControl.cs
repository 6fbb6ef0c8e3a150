/*
 * Edits the stiffener settings of a steel beam-to-column joint: horizontal stiffeners on the
 * column, vertical stiffeners on the beam, and one extra column-web element that is none, a left,
 * right or double diagonal, or a plate. SetDialog_Common copies ThisData into the controls and
 * SetData_Common copies the controls back. Between those two calls, the check-box and combo
 * handlers write to ThisData at once and then refresh the preview, the enabled states and the
 * material combos. The preview is a background picked from the knee type and the bracket pair,
 * with transparent overlays drawn over it. The control also tells the welds and stiffener-details
 * controls to refresh their own states.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using static REX.DSteelConnB2CEP.Data;
using REX.DSteelConnB2CEP.Properties;

using REX.Common;
using REX.Common.Steel.Connections;
using REX.Common.Engine.Controls;

using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

using ExtensionAccessor;
using FormControls;
using LayoutSupport;
using ExtensionControls;
using ImageComboControls;

namespace StiffenersUi
{
  /// <summary>
  /// Built on ExtensionControlBase. The base class calls the overridden *_Common hooks below, and
  /// the ThisData and ThisExtension used throughout come from that base class.
  /// </summary>
  internal class StiffenersControl : ExtensionControlBase
  {
    /// <summary>
    /// Container that owns imageListVertMaterial, because that list is created with this container.
    /// Dispose releases it.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.GroupBox groupBox1;
    private System.Windows.Forms.GroupBox groupBox2;
    /// <summary>
    /// Edit boxes and the data they map to: editBox1 and editBox2 hold HorClmn.upThick and
    /// downThick, editBox7 and editBox8 hold VerBeam.upThick and downThick, editBox27 holds Plate
    /// dimY and editBox30 holds Plate dimX. editBox4 is one thickness box shared by Diagonal.thick
    /// and Plate.Dimens.thick, and the stored AddClmnWeb.type decides which of the two it shows and
    /// writes.
    /// </summary>
    private REXEditBox editBox1;
    private REXEditBox editBox2;
    private REXPictureBox pictureBox;
    private CheckBox checkBox1;
    private REXEditBox editBox4;
    private Label label2;
    private Label label5;
    private Label label6;
    private GroupBox groupBox3;
    private REXEditBox editBox7;
    private REXEditBox editBox8;
    private Label label8;
    /// <summary>
    /// Material combos for HorClmn (commComboBox1), VerBeam (commComboBox2) and the extra web
    /// element (commComboBox3). Their Tag is set to the selected index as an int by
    /// SelectComboIndices and SetDialog_Common.
    /// </summary>
    private ComboBox commComboBox1;
    private ComboBox commComboBox2;
    private Label label3;
    private REXIndexLabel indexLabelTHD;
    private REXIndexLabel indexLabelTHU;
    private REXIndexLabel indexLabelTA;
    private REXIndexLabel indexLabelWA;
    private REXIndexLabel indexLabelHA;
    private CheckBox checkBox3;
    private Label label13;
    private Label label26;
    private Label label25;
    private REXEditBox editBox27;
    private Label label28;
    private Label label29;
    private REXEditBox editBox29;
    private CheckBox checkBox4;
    private CheckBox checkBox2;
    /// <summary>
    /// Images for comboBoxAddStiff. UC_FormImageLists refills the list, and each ImageComboItem(n)
    /// in the combo shows image n of this list.
    /// </summary>
    private ImageList imageListVertMaterial;
    private Label label1;
    private Label label4;
    private Label label7;
    private REXEditBox editBox3;
    private Label label10;
    private Label label31;
    private Label label32;
    private REXEditBox editBox30;
    private ComboBox commComboBox3;
    /// <summary>
    /// The selected index here stands for the extra web element: 0 none, 1 left diagonal, 2 right
    /// diagonal, 3 double diagonal, 4 plate. Add_WebStiff_Type_Combo and SetData_Common both decode
    /// it with this table, so the two must stay in step.
    /// </summary>
    private ImageComboBox comboBoxAddStiff;
    private Label label17;
    private REXIndexLabel indexLabelTVU;
    private REXIndexLabel indexLabelTVD;

    /// <summary>
    /// InitializeComponent runs first so that every control field already exists when the base
    /// InitializeControl runs.
    /// </summary>
    public StiffenersControl(REXExtension Ext) : base(Ext)
    {
      InitializeComponent();
      this.InitializeControl();
    }

    static StiffenersControl()
    {
    }

    /// <summary>
    /// Releases the components container, and with it the image list, only on an explicit dispose.
    /// The base class then disposes the child controls.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if ( disposing && ( components != null ) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }


    /// <summary>
    /// Builds the controls and lays them out. ApplyResources loads each control's size, position
    /// and text from the resource entry named after it. All seven registered edit boxes take floats
    /// rounded to 0.01. The designer also wires the event handlers, so setting Checked or
    /// SelectedIndex in code, as SetDialog_Common and UC_FormImageLists do, fires those handlers
    /// just as a user action would.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StiffenersControl));
      this.groupBox1 = new System.Windows.Forms.GroupBox();
      this.indexLabelTHD = new REX.Common.Engine.Controls.REXIndexLabel();
      this.indexLabelTHU = new REX.Common.Engine.Controls.REXIndexLabel();
      this.commComboBox1 = new System.Windows.Forms.ComboBox();
      this.label2 = new System.Windows.Forms.Label();
      this.checkBox1 = new System.Windows.Forms.CheckBox();
      this.editBox1 = new Autodesk.REX.Controls.REXEditBox();
      this.editBox2 = new Autodesk.REX.Controls.REXEditBox();
      this.label5 = new System.Windows.Forms.Label();
      this.label6 = new System.Windows.Forms.Label();
      this.groupBox2 = new System.Windows.Forms.GroupBox();
      this.indexLabelTA = new REX.Common.Engine.Controls.REXIndexLabel();
      this.indexLabelWA = new REX.Common.Engine.Controls.REXIndexLabel();
      this.indexLabelHA = new REX.Common.Engine.Controls.REXIndexLabel();
      this.commComboBox3 = new System.Windows.Forms.ComboBox();
      this.label3 = new System.Windows.Forms.Label();
      this.comboBoxAddStiff = new ImageComboBox();
      this.label17 = new System.Windows.Forms.Label();
      this.checkBox4 = new System.Windows.Forms.CheckBox();
      this.editBox4 = new Autodesk.REX.Controls.REXEditBox();
      this.label1 = new System.Windows.Forms.Label();
      this.label4 = new System.Windows.Forms.Label();
      this.label7 = new System.Windows.Forms.Label();
      this.editBox27 = new Autodesk.REX.Controls.REXEditBox();
      this.editBox30 = new Autodesk.REX.Controls.REXEditBox();
      this.groupBox3 = new System.Windows.Forms.GroupBox();
      this.indexLabelTVU = new REX.Common.Engine.Controls.REXIndexLabel();
      this.indexLabelTVD = new REX.Common.Engine.Controls.REXIndexLabel();
      this.commComboBox2 = new System.Windows.Forms.ComboBox();
      this.label8 = new System.Windows.Forms.Label();
      this.checkBox3 = new System.Windows.Forms.CheckBox();
      this.editBox7 = new Autodesk.REX.Controls.REXEditBox();
      this.editBox8 = new Autodesk.REX.Controls.REXEditBox();
      this.label13 = new System.Windows.Forms.Label();
      this.label26 = new System.Windows.Forms.Label();
      this.imageListVertMaterial = new System.Windows.Forms.ImageList(this.components);
      this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
      this.label25 = new System.Windows.Forms.Label();
      this.label28 = new System.Windows.Forms.Label();
      this.label29 = new System.Windows.Forms.Label();
      this.editBox29 = new Autodesk.REX.Controls.REXEditBox();
      this.checkBox2 = new System.Windows.Forms.CheckBox();
      this.editBox3 = new Autodesk.REX.Controls.REXEditBox();
      this.label10 = new System.Windows.Forms.Label();
      this.label31 = new System.Windows.Forms.Label();
      this.label32 = new System.Windows.Forms.Label();
      this.groupBox1.SuspendLayout();
      this.groupBox2.SuspendLayout();
      this.groupBox3.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
      this.SuspendLayout();
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.indexLabelTHD);
      this.groupBox1.Controls.Add(this.indexLabelTHU);
      this.groupBox1.Controls.Add(this.commComboBox1);
      this.groupBox1.Controls.Add(this.label2);
      this.groupBox1.Controls.Add(this.checkBox1);
      this.groupBox1.Controls.Add(this.editBox1);
      this.groupBox1.Controls.Add(this.editBox2);
      this.groupBox1.Controls.Add(this.label5);
      this.groupBox1.Controls.Add(this.label6);
      resources.ApplyResources(this.groupBox1, "horStiffGroup");
      this.groupBox1.Name = "horStiffGroup";
      this.groupBox1.TabStop = false;
      // 
      // indexLabelTHD
      // 
      this.indexLabelTHD.IndexCoeff = 0.9D;
      this.indexLabelTHD.LeftAlign = false;
      resources.ApplyResources(this.indexLabelTHD, "thdIndexLabel");
      this.indexLabelTHD.Name = "thdIndexLabel";
      // 
      // indexLabelTHU
      // 
      this.indexLabelTHU.IndexCoeff = 0.9D;
      this.indexLabelTHU.LeftAlign = false;
      resources.ApplyResources(this.indexLabelTHU, "thuIndexLabel");
      this.indexLabelTHU.Name = "thuIndexLabel";
      // 
      // commComboBox1
      // 
      this.commComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      resources.ApplyResources(this.commComboBox1, "horColStiffMaterial");
      this.commComboBox1.FormattingEnabled = true;
      this.commComboBox1.Name = "horColStiffMaterial";
      // 
      // label2
      // 
      resources.ApplyResources(this.label2, "horColStiffMaterialLabel");
      this.label2.Name = "horColStiffMaterialLabel";
      // 
      // checkBox1
      // 
      resources.ApplyResources(this.checkBox1, "horColStiffCheck");
      this.checkBox1.Name = "horColStiffCheck";
      this.checkBox1.UseVisualStyleBackColor = true;
      this.checkBox1.CheckedChanged += new System.EventHandler(this.Hor_Col_Stiff_Check);
      // 
      // editBox1
      // 
      this.editBox1.BackColor = System.Drawing.Color.LightCoral;
      this.editBox1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox1.Complex = false;
      this.editBox1.ComplexSeparator = "\x00a0";
      this.editBox1.ComplexSpaceSeparator = false;
      this.editBox1.ComplexUnitOnEnd = false;
      this.editBox1.CorrectValue = "";
      this.editBox1.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox1.Epsilon = 0;
      this.editBox1.InvalidCharacters = "";
      resources.ApplyResources(this.editBox1, "horColStiffUpThickEdit");
      this.editBox1.MaxTokens = 0;
      this.editBox1.MinTokens = 0;
      this.editBox1.Name = "horColStiffUpThickEdit";
      this.editBox1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox1.OriginalTextOnEnter = true;
      this.editBox1.RangeMax = 0;
      this.editBox1.RangeMin = 0;
      this.editBox1.RememberCorrect = true;
      this.editBox1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox1.RoundingIncrement = 0.01;
      this.editBox1.Separator = ",";
      this.editBox1.Tag = "UC_SectionDim";
      // 
      // editBox2
      // 
      this.editBox2.BackColor = System.Drawing.Color.LightCoral;
      this.editBox2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox2.Complex = false;
      this.editBox2.ComplexSeparator = "\x00a0";
      this.editBox2.ComplexSpaceSeparator = false;
      this.editBox2.ComplexUnitOnEnd = false;
      this.editBox2.CorrectValue = "";
      this.editBox2.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox2.Epsilon = 0;
      this.editBox2.InvalidCharacters = "";
      resources.ApplyResources(this.editBox2, "horColStiffDownThickEdit");
      this.editBox2.MaxTokens = 0;
      this.editBox2.MinTokens = 0;
      this.editBox2.Name = "horColStiffDownThickEdit";
      this.editBox2.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox2.OriginalTextOnEnter = true;
      this.editBox2.RangeMax = 0;
      this.editBox2.RangeMin = 0;
      this.editBox2.RememberCorrect = true;
      this.editBox2.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox2.RoundingIncrement = 0.01;
      this.editBox2.Separator = ",";
      this.editBox2.Tag = "UC_SectionDim";
      // 
      // label5
      // 
      resources.ApplyResources(this.label5, "horColStiffDownThickLabel");
      this.label5.Name = "horColStiffDownThickLabel";
      // 
      // label6
      // 
      resources.ApplyResources(this.label6, "horColStiffUpThickLabel");
      this.label6.Name = "horColStiffUpThickLabel";
      // 
      // groupBox2
      // 
      this.groupBox2.Controls.Add(this.indexLabelTA);
      this.groupBox2.Controls.Add(this.indexLabelWA);
      this.groupBox2.Controls.Add(this.indexLabelHA);
      this.groupBox2.Controls.Add(this.commComboBox3);
      this.groupBox2.Controls.Add(this.label3);
      this.groupBox2.Controls.Add(this.comboBoxAddStiff);
      this.groupBox2.Controls.Add(this.label17);
      this.groupBox2.Controls.Add(this.checkBox4);
      this.groupBox2.Controls.Add(this.editBox4);
      this.groupBox2.Controls.Add(this.label1);
      this.groupBox2.Controls.Add(this.editBox27);
      this.groupBox2.Controls.Add(this.editBox30);
      this.groupBox2.Controls.Add(this.label4);
      this.groupBox2.Controls.Add(this.label7);
      this.groupBox2.ForeColor = System.Drawing.SystemColors.ControlText;
      resources.ApplyResources(this.groupBox2, "additionalGroup");
      this.groupBox2.Name = "additionalGroup";
      this.groupBox2.TabStop = false;
      // 
      // indexLabelTA
      // 
      this.indexLabelTA.IndexCoeff = 0.9D;
      this.indexLabelTA.LeftAlign = false;
      resources.ApplyResources(this.indexLabelTA, "taIndexLabel");
      this.indexLabelTA.Name = "taIndexLabel";
      // 
      // indexLabelWA
      // 
      this.indexLabelWA.IndexCoeff = 0.9D;
      this.indexLabelWA.LeftAlign = false;
      resources.ApplyResources(this.indexLabelWA, "waIndexLabel");
      this.indexLabelWA.Name = "waIndexLabel";
      // 
      // indexLabelHA
      // 
      this.indexLabelHA.IndexCoeff = 0.9D;
      this.indexLabelHA.LeftAlign = false;
      resources.ApplyResources(this.indexLabelHA, "haIndexLabel");
      this.indexLabelHA.Name = "haIndexLabel";
      // 
      // commComboBox3
      // 
      this.commComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      resources.ApplyResources(this.commComboBox3, "webStiffMaterial");
      this.commComboBox3.FormattingEnabled = true;
      this.commComboBox3.Name = "webStiffMaterial";
      // 
      // label3
      // 
      resources.ApplyResources(this.label3, "webStiffMaterialLabel");
      this.label3.Name = "webStiffMaterialLabel";
      // 
      // comboBoxAddStiff
      // 
      this.comboBoxAddStiff.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
      this.comboBoxAddStiff.DropDownHeight = 300;
      this.comboBoxAddStiff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxAddStiff.DropDownWidth = 57;
      this.comboBoxAddStiff.FormattingEnabled = true;
      resources.ApplyResources(this.comboBoxAddStiff, "addWebStiffTypeCombo");
      this.comboBoxAddStiff.Name = "addWebStiffTypeCombo";
      this.comboBoxAddStiff.SelectedIndexChanged += new System.EventHandler(this.Add_WebStiff_Type_Combo);
      // 
      // label17
      // 
      resources.ApplyResources(this.label17, "addWebStiffTypeLabel");
      this.label17.Name = "addWebStiffTypeLabel";
      // 
      // checkBox4
      // 
      resources.ApplyResources(this.checkBox4, "bilateralCheck");
      this.checkBox4.Name = "bilateralCheck";
      this.checkBox4.UseVisualStyleBackColor = true;
      this.checkBox4.CheckedChanged += new System.EventHandler(this.Bilateral_Check);
      // 
      // editBox4
      // 
      this.editBox4.BackColor = System.Drawing.Color.LightCoral;
      this.editBox4.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox4.Complex = false;
      this.editBox4.ComplexSeparator = "\x00a0";
      this.editBox4.ComplexSpaceSeparator = false;
      this.editBox4.ComplexUnitOnEnd = false;
      this.editBox4.CorrectValue = "";
      this.editBox4.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox4.Epsilon = 0;
      this.editBox4.InvalidCharacters = "";
      resources.ApplyResources(this.editBox4, "webStiffThickEdit");
      this.editBox4.MaxTokens = 0;
      this.editBox4.MinTokens = 0;
      this.editBox4.Name = "webStiffThickEdit";
      this.editBox4.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox4.OriginalTextOnEnter = true;
      this.editBox4.RangeMax = 0;
      this.editBox4.RangeMin = 0;
      this.editBox4.RememberCorrect = true;
      this.editBox4.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox4.RoundingIncrement = 0.01;
      this.editBox4.Separator = ",";
      this.editBox4.Tag = "UC_SectionDim";
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "webStiffThickLabel");
      this.label1.Name = "webStiffThickLabel";
      // 
      // label4
      // 
      resources.ApplyResources(this.label4, "plateHeightLabel");
      this.label4.Name = "plateHeightLabel";
      // 
      // label7
      // 
      resources.ApplyResources(this.label7, "plateWidthLabel");
      this.label7.Name = "plateWidthLabel";
      // 
      // editBox27
      // 
      this.editBox27.BackColor = System.Drawing.Color.LightCoral;
      this.editBox27.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox27.Complex = false;
      this.editBox27.ComplexSeparator = "\x00a0";
      this.editBox27.ComplexSpaceSeparator = false;
      this.editBox27.ComplexUnitOnEnd = false;
      this.editBox27.CorrectValue = "";
      this.editBox27.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox27.Epsilon = 0;
      this.editBox27.InvalidCharacters = "";
      resources.ApplyResources(this.editBox27, "plateHeightEdit");
      this.editBox27.MaxTokens = 0;
      this.editBox27.MinTokens = 0;
      this.editBox27.Name = "plateHeightEdit";
      this.editBox27.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox27.OriginalTextOnEnter = true;
      this.editBox27.RangeMax = 0;
      this.editBox27.RangeMin = 0;
      this.editBox27.RememberCorrect = true;
      this.editBox27.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox27.RoundingIncrement = 0.01;
      this.editBox27.Separator = ",";
      this.editBox27.Tag = "UC_SectionDim";
      // 
      // editBox30
      // 
      this.editBox30.BackColor = System.Drawing.Color.LightCoral;
      this.editBox30.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox30.Complex = false;
      this.editBox30.ComplexSeparator = "\x00a0";
      this.editBox30.ComplexSpaceSeparator = false;
      this.editBox30.ComplexUnitOnEnd = false;
      this.editBox30.CorrectValue = "";
      this.editBox30.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox30.Epsilon = 0;
      this.editBox30.InvalidCharacters = "";
      resources.ApplyResources(this.editBox30, "plateWidthEdit");
      this.editBox30.MaxTokens = 0;
      this.editBox30.MinTokens = 0;
      this.editBox30.Name = "plateWidthEdit";
      this.editBox30.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox30.OriginalTextOnEnter = true;
      this.editBox30.RangeMax = 0;
      this.editBox30.RangeMin = 0;
      this.editBox30.RememberCorrect = true;
      this.editBox30.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox30.RoundingIncrement = 0.01;
      this.editBox30.Separator = ",";
      this.editBox30.Tag = "UC_SectionDim";
      // 
      // groupBox3
      // 
      this.groupBox3.Controls.Add(this.indexLabelTVD);
      this.groupBox3.Controls.Add(this.indexLabelTVU);
      this.groupBox3.Controls.Add(this.commComboBox2);
      this.groupBox3.Controls.Add(this.label8);
      this.groupBox3.Controls.Add(this.checkBox3);
      this.groupBox3.Controls.Add(this.editBox7);
      this.groupBox3.Controls.Add(this.editBox8);
      this.groupBox3.Controls.Add(this.label13);
      this.groupBox3.Controls.Add(this.label26);
      resources.ApplyResources(this.groupBox3, "verStiffGroup");
      this.groupBox3.Name = "verStiffGroup";
      this.groupBox3.TabStop = false;
      // 
      // indexLabelTVU
      // 
      this.indexLabelTVU.IndexCoeff = 0.9D;
      this.indexLabelTVU.LeftAlign = false;
      resources.ApplyResources(this.indexLabelTVU, "tvuIndexLabel");
      this.indexLabelTVU.Name = "tvuIndexLabel";
      // 
      // indexLabelTVD
      // 
      this.indexLabelTVD.IndexCoeff = 0.9D;
      this.indexLabelTVD.LeftAlign = false;
      resources.ApplyResources(this.indexLabelTVD, "tvdIndexLabel");
      this.indexLabelTVD.Name = "tvdIndexLabel";
      // 
      // commComboBox2
      // 
      this.commComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      resources.ApplyResources(this.commComboBox2, "verBeamStiffMaterial");
      this.commComboBox2.FormattingEnabled = true;
      this.commComboBox2.Name = "verBeamStiffMaterial";
      // 
      // label8
      // 
      resources.ApplyResources(this.label8, "verBeamStiffMaterialLabel");
      this.label8.Name = "verBeamStiffMaterialLabel";
      // 
      // checkBox3
      // 
      resources.ApplyResources(this.checkBox3, "verBeamStiffCheck");
      this.checkBox3.Name = "verBeamStiffCheck";
      this.checkBox3.UseVisualStyleBackColor = true;
      this.checkBox3.CheckedChanged += new System.EventHandler(this.Ver_Beam_Stiff_Check);
      // 
      // editBox7
      // 
      this.editBox7.BackColor = System.Drawing.Color.LightCoral;
      this.editBox7.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox7.Complex = false;
      this.editBox7.ComplexSeparator = "\x00a0";
      this.editBox7.ComplexSpaceSeparator = false;
      this.editBox7.ComplexUnitOnEnd = false;
      this.editBox7.CorrectValue = "";
      this.editBox7.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox7.Epsilon = 0;
      this.editBox7.InvalidCharacters = "";
      resources.ApplyResources(this.editBox7, "verBeamStiffUpThickEdit");
      this.editBox7.MaxTokens = 0;
      this.editBox7.MinTokens = 0;
      this.editBox7.Name = "verBeamStiffUpThickEdit";
      this.editBox7.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox7.OriginalTextOnEnter = true;
      this.editBox7.RangeMax = 0;
      this.editBox7.RangeMin = 0;
      this.editBox7.RememberCorrect = true;
      this.editBox7.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox7.RoundingIncrement = 0.01;
      this.editBox7.Separator = ",";
      this.editBox7.Tag = "UC_SectionDim";
      // 
      // editBox8
      // 
      this.editBox8.BackColor = System.Drawing.Color.LightCoral;
      this.editBox8.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox8.Complex = false;
      this.editBox8.ComplexSeparator = "\x00a0";
      this.editBox8.ComplexSpaceSeparator = false;
      this.editBox8.ComplexUnitOnEnd = false;
      this.editBox8.CorrectValue = "";
      this.editBox8.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox8.Epsilon = 0;
      this.editBox8.InvalidCharacters = "";
      resources.ApplyResources(this.editBox8, "verBeamStiffDownThickEdit");
      this.editBox8.MaxTokens = 0;
      this.editBox8.MinTokens = 0;
      this.editBox8.Name = "verBeamStiffDownThickEdit";
      this.editBox8.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox8.OriginalTextOnEnter = true;
      this.editBox8.RangeMax = 0;
      this.editBox8.RangeMin = 0;
      this.editBox8.RememberCorrect = true;
      this.editBox8.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox8.RoundingIncrement = 0.01;
      this.editBox8.Separator = ",";
      this.editBox8.Tag = "UC_SectionDim";
      // 
      // label13
      // 
      resources.ApplyResources(this.label13, "verBeamStiffDownThickLabel");
      this.label13.Name = "verBeamStiffDownThickLabel";
      // 
      // label26
      // 
      resources.ApplyResources(this.label26, "verBeamStiffUpThickLabel");
      this.label26.Name = "verBeamStiffUpThickLabel";
      // 
      // imageListVertMaterial
      // 
      this.imageListVertMaterial.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
      resources.ApplyResources(this.imageListVertMaterial, "addWebStiffTypeImageList");
      this.imageListVertMaterial.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // pictureBox
      // 
      this.pictureBox.BackColor = System.Drawing.Color.White;
      resources.ApplyResources(this.pictureBox, "pictureBox");
      this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.pictureBox.InitialImage = null;
      this.pictureBox.Name = "pictureBox";
      this.pictureBox.TabStop = false;
      // 
      // label25
      // 
      resources.ApplyResources(this.label25, "verColStiffUpThickLabel");
      this.label25.Name = "verColStiffUpThickLabel";
      // 
      // label28
      // 
      resources.ApplyResources(this.label28, "verColStiffUpThickLabel2");
      this.label28.Name = "verColStiffUpThickLabel2";
      // 
      // label29
      // 
      resources.ApplyResources(this.label29, "verColStiffUpThickLabel3");
      this.label29.Name = "verColStiffUpThickLabel3";
      // 
      // editBox29
      // 
      this.editBox29.BackColor = System.Drawing.Color.LightCoral;
      this.editBox29.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox29.Complex = false;
      this.editBox29.ComplexSeparator = "\x00a0";
      this.editBox29.ComplexSpaceSeparator = false;
      this.editBox29.ComplexUnitOnEnd = false;
      this.editBox29.CorrectValue = "";
      this.editBox29.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox29.Epsilon = 0;
      this.editBox29.InvalidCharacters = "";
      resources.ApplyResources(this.editBox29, "verColStiffUpThickEdit");
      this.editBox29.MaxTokens = 0;
      this.editBox29.MinTokens = 0;
      this.editBox29.Name = "verColStiffUpThickEdit";
      this.editBox29.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox29.OriginalTextOnEnter = true;
      this.editBox29.RangeMax = 0;
      this.editBox29.RangeMin = 0;
      this.editBox29.RememberCorrect = true;
      this.editBox29.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox29.RoundingIncrement = 0.01;
      this.editBox29.Separator = ",";
      this.editBox29.Tag = "UC_SectionDim";
      // 
      // checkBox2
      // 
      resources.ApplyResources(this.checkBox2, "verColStiffCheck");
      this.checkBox2.Name = "verColStiffCheck";
      this.checkBox2.UseVisualStyleBackColor = true;
      this.checkBox2.CheckedChanged += new System.EventHandler(this.Ver_Beam_Stiff_Check);
      // 
      // editBox3
      // 
      this.editBox3.BackColor = System.Drawing.Color.LightCoral;
      this.editBox3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
      this.editBox3.Complex = false;
      this.editBox3.ComplexSeparator = "\x00a0";
      this.editBox3.ComplexSpaceSeparator = false;
      this.editBox3.ComplexUnitOnEnd = false;
      this.editBox3.CorrectValue = "";
      this.editBox3.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
      this.editBox3.Epsilon = 0;
      this.editBox3.InvalidCharacters = "";
      resources.ApplyResources(this.editBox3, "verColStiffDownThickEdit");
      this.editBox3.MaxTokens = 0;
      this.editBox3.MinTokens = 0;
      this.editBox3.Name = "verColStiffDownThickEdit";
      this.editBox3.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Indeterminate;
      this.editBox3.OriginalTextOnEnter = true;
      this.editBox3.RangeMax = 0;
      this.editBox3.RangeMin = 0;
      this.editBox3.RememberCorrect = true;
      this.editBox3.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Normal;
      this.editBox3.RoundingIncrement = 0.01;
      this.editBox3.Separator = ",";
      this.editBox3.Tag = "UC_SectionDim";
      // 
      // label10
      // 
      resources.ApplyResources(this.label10, "verColStiffDownThickLabel");
      this.label10.Name = "verColStiffDownThickLabel";
      // 
      // label31
      // 
      resources.ApplyResources(this.label31, "verColStiffDownThickLabel2");
      this.label31.Name = "verColStiffDownThickLabel2";
      // 
      // label32
      // 
      resources.ApplyResources(this.label32, "verColStiffDownThickLabel3");
      this.label32.Name = "verColStiffDownThickLabel3";
      // 
      // StiffenersControl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.groupBox3);
      this.Controls.Add(this.pictureBox);
      this.Controls.Add(this.groupBox2);
      this.Controls.Add(this.groupBox1);
      this.Name = "UserControlStiffeners";
      this.VisibleChanged += new System.EventHandler(this.UserControlStiffeners_VisibleChanged);
      this.groupBox1.ResumeLayout(false);
      this.groupBox1.PerformLayout();
      this.groupBox2.ResumeLayout(false);
      this.groupBox2.PerformLayout();
      this.groupBox3.ResumeLayout(false);
      this.groupBox3.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
      this.ResumeLayout(false);

    }

    /// <summary>
    /// Puts the same index into all three material combos. A combo is skipped when it has too few
    /// items: with index 3, a combo holding three materials is left as it is. An index of -1 passes
    /// the guard and clears the selection. Tag records the index only for the combos that were
    /// changed.
    /// </summary>
    public void SelectComboIndices( int index )
    {
      if( commComboBox1.Items.Count > index )
      {
        commComboBox1.SelectedIndex = index;
        commComboBox1.Tag = index;
      }
      if( commComboBox2.Items.Count > index )
      {
        commComboBox2.SelectedIndex = index;
        commComboBox2.Tag = index;
      }
      if( commComboBox3.Items.Count > index )
      {
        commComboBox3.SelectedIndex = index;
        commComboBox3.Tag = index;
      }
    }

    /// <summary>
    /// Rebuilds the preview. BackgroundImage shows the joint outline, and Image is a new
    /// transparent bitmap with the stiffener overlays drawn on it. When ThisData is null, nothing
    /// is drawn, but the welds control is still told to refresh.
    /// </summary>
    public void UpdatePreviewImage()
    {
      if( this.ThisData != null )
      {

        // Only the two knee types shown pick a background. Any other type leaves the previous
        // background in place.
        switch( this.ThisData.Global.kneeType )
        {
          case GlobalParams.Type.beam2column:
            pictureBox.BackgroundImage = GetBeamToColumnImage();
            break;
          case GlobalParams.Type.beam2column_continue:
            pictureBox.BackgroundImage = GetContinuousBeamImage();
            break;
        }

        #region Преобразование коллекций изображений в Bitmap
        // The bitmap matches the picture box size and starts transparent, so the background shows
        // wherever no overlay is drawn.
        Bitmap bitmap = new Bitmap( pictureBox.Width, pictureBox.Height );
        Graphics gr = Graphics.FromImage( bitmap );

        // The web overlay is drawn first so that the later views paint over it. Every overlay is
        // drawn at the origin without scaling, so the resources line up only if they share the
        // picture box's layout.
        Image image = GetWebStiffenersImage();
        if( image != null ) { gr.DrawImage( image, 0, 0 ); }

        // The vertical beam-stiffener views appear only on the sides that have a real bracket. A
        // vstiff bracket type adds nothing here.
        if( this.ThisData.Stiffeners.VerBeam.exist )
        {
          if( this.ThisData.BracketUpper.type == BracketParams.Type.bracket )
          {
            gr.DrawImage( Resources.StiffVerticalUpBracket(), 0, 0 );
            gr.DrawImage( Resources.StiffVerticalUpBracketViewUp(), 0, 0 );
          }
          if( this.ThisData.BracketLower.type == BracketParams.Type.bracket )
          {
            gr.DrawImage( Resources.StiffVerticalLowBracket(), 0, 0 );
            gr.DrawImage( Resources.StiffVerticalLowBracketViewLow(), 0, 0 );
          }
          // The front view is drawn once when at least one side has a bracket, not once per side.
          if( this.ThisData.BracketUpper.type == BracketParams.Type.bracket ||
              this.ThisData.BracketLower.type == BracketParams.Type.bracket )
          {
            gr.DrawImage( Resources.StiffVerticalViewFront(), 0, 0 );
          }
        }
        // The up and low web view is needed for horizontal column stiffeners and also for a
        // diagonal. Plate-only cases use their own NoStiff images further down.
        if( this.ThisData.Stiffeners.HorClmn.exist
      || this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.diagonal )
        {
          gr.DrawImage( Resources.StiffWebViewUpLow(), 0, 0 );
        }
        // For a plate, the bilateral flag chooses the two-plate or the one-plate image. When
        // horizontal stiffeners are absent, the NoStiff variants are used instead.
        if( this.ThisData.Stiffeners.HorClmn.exist )
        {
          if( this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate )
          {
            if( this.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral )
            {
              gr.DrawImage( Resources.StiffDoublePlateWebViewUpLow(), 0, 0 );
            }
            else
            {
              gr.DrawImage( Resources.StiffOnePlateWebViewUpLow(), 0, 0 );
            }
          }
        }
        else if( this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate )
        {
          if( this.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral )
          {
            gr.DrawImage( Resources.StiffDoublePlateWebViewUpLowNoStiff(), 0, 0 );
          }
          else
          {
            gr.DrawImage( Resources.StiffOnePlateWebViewUpLowNoStiff(), 0, 0 );
          }
        }
        pictureBox.Image = bitmap;
        #endregion
      }
      ( (SteelConnectionExtension)this.ThisExtension ).GetWeldsControl().UpdateStiffenerEnabled();
    }

    /// <summary>
    /// Applies a new joint code in two steps. First the vertical beam-stiffener group is shown or
    /// hidden. Then the web-type images and items are rebuilt, and re-selecting the stored type
    /// fires Add_WebStiff_Type_Combo.
    /// </summary>
    internal void UpdateForJointCode( JointCodeNumber number )
    {
      UC_FormVisibility( number );
      UC_FormImageLists( number );
    }

    /// <summary>
    /// Only joint codes 523, 524, 526 and 527 (EURO2004, EURO2004_POL, EURO2004_FRA, UNKNOWN) show the vertical beam-stiffener group. For every
    /// other code the group is hidden.
    /// </summary>
    private void UC_FormVisibility( JointCodeNumber number )
    {
      bool isVisible = number == JointCodeNumber.EURO2004 || number == JointCodeNumber.EURO2004_POL ||
                       number == JointCodeNumber.EURO2004_FRA || number == JointCodeNumber.UNKNOWN;
      groupBox3.Visible = isVisible;
    }

    /// <summary>
    /// Loads five images in the fixed order none, left, right, double, plate. The bolted or welded
    /// drawing set is chosen by Global.isBolted, and the beam-to-column or continuous set by
    /// kneeType. Any other knee type leaves the list empty.
    /// </summary>
    private void UC_FormImageLists( JointCodeNumber number )
    {
      #region Формирование списков изображений
      imageListVertMaterial.Images.Clear();
      switch( this.ThisData.Global.kneeType )
      {
        case GlobalParams.Type.beam2column:
          if( this.ThisData.Global.isBolted )
          {
            imageListVertMaterial.Images.Add( Resources.BcWebNo() );
            imageListVertMaterial.Images.Add( Resources.BcWebStiffDiagLeft() );
            imageListVertMaterial.Images.Add( Resources.BcWebStiffDiagRight() );
            imageListVertMaterial.Images.Add( Resources.BcWebStiffDiagDouble() );
            imageListVertMaterial.Images.Add( Resources.BcWebPlate() );
          }
          else
          {
            imageListVertMaterial.Images.Add( Resources.BcWeldedWebNo() );
            imageListVertMaterial.Images.Add( Resources.BcWeldedWebStiffDiagLeft() );
            imageListVertMaterial.Images.Add( Resources.BcWeldedWebStiffDiagRight() );
            imageListVertMaterial.Images.Add( Resources.BcWeldedWebStiffDiagDouble() );
            imageListVertMaterial.Images.Add( Resources.BcWeldedWebPlate() );
          }
          break;
        case GlobalParams.Type.beam2column_continue:
          if( this.ThisData.Global.isBolted )
          {
            imageListVertMaterial.Images.Add( Resources.WebNo() );
            imageListVertMaterial.Images.Add( Resources.WebStiffDiagLeft() );
            imageListVertMaterial.Images.Add( Resources.WebStiffDiagRight() );
            imageListVertMaterial.Images.Add( Resources.WebStiffDiagDouble() );
            imageListVertMaterial.Images.Add( Resources.WebPlate() );
          }
          else
          {
            imageListVertMaterial.Images.Add( Resources.WeldedWebNo() );
            imageListVertMaterial.Images.Add( Resources.WeldedWebStiffDiagLeft() );
            imageListVertMaterial.Images.Add( Resources.WeldedWebStiffDiagRight() );
            imageListVertMaterial.Images.Add( Resources.WeldedWebStiffDiagDouble() );
            imageListVertMaterial.Images.Add( Resources.WeldedWebPlate() );
          }
          break;
      }
      // The image list is attached before the items are added, because each item refers to an
      // image only by its position in this list.
      comboBoxAddStiff.SetImageList( imageListVertMaterial );

      comboBoxAddStiff.Items.Clear();
      // Items 0 to 3 (none and the three diagonals) are offered for every joint code.
      comboBoxAddStiff.Items.Add( new ImageComboItem( 0 ) );
      comboBoxAddStiff.Items.Add( new ImageComboItem( 1 ) );
      comboBoxAddStiff.Items.Add( new ImageComboItem( 2 ) );
      comboBoxAddStiff.Items.Add( new ImageComboItem( 3 ) );
      // The plate item (index 4) is added only for codes 515, 523, 524, 526 and 527. For
      // other codes the combo offers only none and the diagonal types.
      if( number == JointCodeNumber.CM66 || number == JointCodeNumber.EURO2004 ||
          number == JointCodeNumber.EURO2004_POL || number == JointCodeNumber.EURO2004_FRA ||
          number == JointCodeNumber.UNKNOWN )
      {
        comboBoxAddStiff.Items.Add( new ImageComboItem( 4 ) );
      }
      #endregion
      // Selecting the item for the stored type fires Add_WebStiff_Type_Combo, so the data, the
      // preview and the enabled state are all refreshed from this point. A diagonal type outside
      // left, right and dbl, or a plate where the code offers no plate item, leaves the selection
      // unchanged.
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          comboBoxAddStiff.SelectedIndex = 0;
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          switch( this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type )
          {
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
              comboBoxAddStiff.SelectedIndex = 1;
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
              comboBoxAddStiff.SelectedIndex = 2;
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
              comboBoxAddStiff.SelectedIndex = 3;
              break;
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          if( comboBoxAddStiff.Items.Count > 4 )
            comboBoxAddStiff.SelectedIndex = 4;
          break;
      }
    }

    /// <summary>
    /// Sets the enabled states for the extra web element from the stored type. With none, the plate
    /// size, the bilateral check and the thickness are all disabled. With a plate, all of them are
    /// enabled. With a diagonal, only the thickness and the material label stay enabled. A type
    /// outside these three cases keeps the all-enabled defaults. The flags are named visible but
    /// only ever set Enabled.
    /// </summary>
    private void UC_FormBehaviorOfAdditional()
    {
      bool editVisible = true;
      EOnDisable editEnable = EOnDisable.Indeterminate;
      bool vstiffVisible = true;
      EOnDisable vstiffEnable = EOnDisable.Indeterminate;
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          editVisible = false;
          editEnable = EOnDisable.Disabled;
          vstiffVisible = false;
          vstiffEnable = EOnDisable.Disabled;
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          editVisible = true;
          editEnable = EOnDisable.Indeterminate;
          vstiffVisible = true;
          vstiffEnable = EOnDisable.Indeterminate;
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          editVisible = false;
          editEnable = EOnDisable.Disabled;
          vstiffVisible = true;
          vstiffEnable = EOnDisable.Indeterminate;
          break;
      }

      // Height, width and the bilateral check apply only to a plate.
      label4.Enabled = editVisible;
      indexLabelHA.Enabled = editVisible;
      editBox27.Enabled = editVisible;
      label7.Enabled = editVisible;
      indexLabelWA.Enabled = editVisible;
      editBox30.Enabled = editVisible;
      checkBox4.Enabled = editVisible;

      // A diagonal and a plate both use the shared thickness box and the material label.
      label1.Enabled = vstiffVisible;
      indexLabelTA.Enabled = vstiffVisible;
      editBox4.Enabled = vstiffVisible;
      label3.Enabled = vstiffVisible;

      // OnDisableAction is set to Disabled together with Enabled = false and to Indeterminate
      // otherwise. This keeps the edit boxes' own disabled handling in line with the enabled flags
      // above.
      editBox27.OnDisableAction = editEnable;
      editBox30.OnDisableAction = editEnable;
      editBox4.OnDisableAction = vstiffEnable;

      ( (SteelConnectionExtension)this.ThisExtension ).GetStiffenerDetailsControl().UpdateEnabledStates();
    }

    /// <summary>
    /// Each material combo is handed to ControlStateHelper with two flags: whether its component
    /// exists and whether a default component material is set. For the web combo, existence means
    /// any type other than none. How the two flags combine is decided inside the helper.
    /// </summary>
    private void UC_FormBehaviorMaterials()
    {
      ControlStateHelper.SetComboBoxEnabled( this.commComboBox1, this.ThisData.Stiffeners.HorClmn.exist, this.ThisData.Global.isDefComponentMaterialSet );
      ControlStateHelper.SetComboBoxEnabled( this.commComboBox2, this.ThisData.Stiffeners.VerBeam.exist, this.ThisData.Global.isDefComponentMaterialSet );
      ControlStateHelper.SetComboBoxEnabled( this.commComboBox3, this.ThisData.Stiffeners.AddClmnWeb.type != StiffenersParams.AdditionalOnColumn.Type.none, this.ThisData.Global.isDefComponentMaterialSet );
    }

    /// <summary>
    /// Fills in plate dimensions that are still zero or negative, below 1e-12, and writes each new
    /// value into its edit box. Values that are already positive are kept. Example for dimY: beam h
    /// = 0.4, upper bracket height 0.2, no lower bracket, horizontal stiffeners with downThick
    /// 0.012 and upThick 0.010. That gives 0.32 + 0.16 + 0.8 × 0.002 = 0.4816. Any bracket type
    /// other than none adds its height, including vstiff.
    /// </summary>
    private void UC_InitDefaultPlateParams()
    {
      if( this.ThisData.Stiffeners.AddClmnWeb.type != StiffenersParams.AdditionalOnColumn.Type.plate ) { return; }

      if( this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY < 1e-12 )
      {
        ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY = 0.8 * this.ThisData.Beam.Section.Dimens.h;
        if( this.ThisData.BracketUpper.type != BracketParams.Type.none )
        {
          ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY += 0.8 * this.ThisData.BracketUpper.height;
        }
        if( this.ThisData.BracketLower.type != BracketParams.Type.none )
        {
          ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY += 0.8 * this.ThisData.BracketLower.height;
        }
        if( this.ThisData.Stiffeners.HorClmn.exist )
        {
          ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY += 0.8 * ( this.ThisData.Stiffeners.HorClmn.downThick -
                                                                    this.ThisData.Stiffeners.HorClmn.upThick );
        }
        this.ThisExtension.DFM.SetDataBase( editBox27, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY );
      }

      // The default width is 80% of the column's inner depth. Example: h = 0.3 and tf = 0.015 give
      // 0.8 × 0.27 = 0.216.
      if( this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimX < 1e-12 )
      {
        ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimX = 0.8 * ( this.ThisData.Column.Dimens.h - 2 * this.ThisData.Column.Dimens.tf );
        this.ThisExtension.DFM.SetDataBase( editBox30, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimX );
      }

      // The default thickness 0.010 is in the same base units that the other dimensions use with
      // DFM.SetDataBase.
      if( this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick < 1e-12 )
      {
        ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick = 0.010;
        this.ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick );
      }
    }

    /// <summary>
    /// Picks the beam-to-column background from the 3 × 3 grid of upper and lower bracket types,
    /// using the bolted or the welded drawing set. For example, an upper bracket, no lower bracket
    /// and a welded joint give BcWeldedUpBracketLowNone. A bracket type outside the three cases
    /// returns null, which clears the background.
    /// </summary>
    private Image GetBeamToColumnImage()
    {
      Image image = null;
      switch( this.ThisData.BracketUpper.type )
      {
        case BracketParams.Type.none:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpNoneLowNone();
              }
              else
              {
                image = Resources.BcWeldedUpNoneLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpNoneLowBracket();
              }
              else
              {
                image = Resources.BcWeldedUpNoneLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpNoneLowStiff();
              }
              else
              {
                image = Resources.BcWeldedUpNoneLowStiff();
              }
              break;
          }
          break;
        case BracketParams.Type.bracket:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpBracketLowNone();
              }
              else
              {
                image = Resources.BcWeldedUpBracketLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpBracketLowBracket();
              }
              else
              {
                image = Resources.BcWeldedUpBracketLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpBracketLowStiff();
              }
              else
              {
                image = Resources.BcWeldedUpBracketLowStiff();
              }
              break;
          }
          break;
        case BracketParams.Type.vstiff:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpStiffLowNone();
              }
              else
              {
                image = Resources.BcWeldedUpStiffLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpStiffLowBracket();
              }
              else
              {
                image = Resources.BcWeldedUpStiffLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.BcUpStiffLowStiff();
              }
              else
              {
                image = Resources.BcWeldedUpStiffLowStiff();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// Same 3 × 3 choice for the continuous-beam knee, drawing from the Stiff and WeldedStiff
    /// images.
    /// </summary>
    private Image GetContinuousBeamImage()
    {
      Image image = null;
      switch( this.ThisData.BracketUpper.type )
      {
        case BracketParams.Type.none:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpNoneLowNone();
              }
              else
              {
                image = Resources.WeldedStiffUpNoneLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpNoneLowBracket();
              }
              else
              {
                image = Resources.WeldedStiffUpNoneLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpNoneLowStiff();
              }
              else
              {
                image = Resources.WeldedStiffUpNoneLowStiff();
              }
              break;
          }
          break;
        case BracketParams.Type.bracket:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpBracketLowNone();
              }
              else
              {
                image = Resources.WeldedStiffUpBracketLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpBracketLowBracket();
              }
              else
              {
                image = Resources.WeldedStiffUpBracketLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpBracketLowStiff();
              }
              else
              {
                image = Resources.WeldedStiffUpBracketLowStiff();
              }
              break;
          }
          break;
        case BracketParams.Type.vstiff:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpStiffLowNone();
              }
              else
              {
                image = Resources.WeldedStiffUpStiffLowNone();
              }
              break;
            case BracketParams.Type.bracket:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpStiffLowBracket();
              }
              else
              {
                image = Resources.WeldedStiffUpStiffLowBracket();
              }
              break;
            case BracketParams.Type.vstiff:
              if( this.ThisData.Global.isBolted )
              {
                image = Resources.StiffUpStiffLowStiff();
              }
              else
              {
                image = Resources.WeldedStiffUpStiffLowStiff();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// Web overlay for a joint with no bracket on either side. The result depends on the web
    /// element type, the diagonal direction and whether horizontal stiffeners exist, and not on
    /// bolted or welded. With type none and no horizontal stiffeners, it returns null and
    /// UpdatePreviewImage draws nothing.
    /// </summary>
    private Image GetWebImageUpNoneLowNone()
    {
      Image image = null;
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpNoneLowNoneWebHor();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpNoneLowNoneWebHorPlate();
          }
          else
          {
            image = Resources.StiffUpNoneLowNoneWebPlate();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          switch( this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type )
          {
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowNoneWebHorLeft();
              }
              else
              {
                image = Resources.StiffUpNoneLowNoneWebLeft();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowNoneWebHorRight();
              }
              else
              {
                image = Resources.StiffUpNoneLowNoneWebRight();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowNoneWebHorDouble();
              }
              else
              {
                image = Resources.StiffUpNoneLowNoneWebDouble();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// A vstiff lower side is drawn like no bracket, so the image is shared with the no-bracket
    /// case.
    /// </summary>
    private Image GetWebImageUpNoneLowStiff()
    {
      return GetWebImageUpNoneLowNone();
    }

    /// <summary>
    /// Same choice as the no-bracket selector, drawn with a lower bracket. Type none without
    /// horizontal stiffeners again gives null.
    /// </summary>
    private Image GetWebImageUpNoneLowBracket()
    {
      Image image = null;
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpNoneLowBracketWebHor();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpNoneLowBracketWebHorPlate();
          }
          else
          {
            image = Resources.StiffUpNoneLowBracketWebPlate();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          switch( this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type )
          {
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowBracketWebHorLeft();
              }
              else
              {
                image = Resources.StiffUpNoneLowBracketWebLeft();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowBracketWebHorRight();
              }
              else
              {
                image = Resources.StiffUpNoneLowBracketWebRight();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpNoneLowBracketWebHorDouble();
              }
              else
              {
                image = Resources.StiffUpNoneLowBracketWebDouble();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// A vstiff on the upper side is treated as no bracket.
    /// </summary>
    private Image GetWebImageUpStiffLowNone()
    {
      return GetWebImageUpNoneLowNone();
    }

    /// <summary>
    /// Both sides vstiff reduce to the no-bracket case.
    /// </summary>
    private Image GetWebImageUpStiffLowStiff()
    {
      return GetWebImageUpNoneLowNone();
    }

    /// <summary>
    /// Upper vstiff with a lower bracket reduces to the lower-bracket-only case.
    /// </summary>
    private Image GetWebImageUpStiffLowBracket()
    {
      return GetWebImageUpNoneLowBracket();
    }

    /// <summary>
    /// Same choice with only an upper bracket. Type none without horizontal stiffeners gives null.
    /// </summary>
    private Image GetWebImageUpBracketLowNone()
    {
      Image image = null;
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpBracketLowNoneWebHor();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpBracketLowNoneWebHorPlate();
          }
          else
          {
            image = Resources.StiffUpBracketLowNoneWebPlate();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          switch( this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type )
          {
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowNoneWebHorLeft();
              }
              else
              {
                image = Resources.StiffUpBracketLowNoneWebLeft();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowNoneWebHorRight();
              }
              else
              {
                image = Resources.StiffUpBracketLowNoneWebRight();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowNoneWebHorDouble();
              }
              else
              {
                image = Resources.StiffUpBracketLowNoneWebDouble();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// A vstiff lower side adds nothing to the upper-bracket image.
    /// </summary>
    private Image GetWebImageUpBracketLowStiff()
    {
      return GetWebImageUpBracketLowNone();
    }

    /// <summary>
    /// Both sides bracketed. Here type none without horizontal stiffeners still returns an image,
    /// so the web overlay in this case is never null for the three known types.
    /// </summary>
    private Image GetWebImageUpBracketLowBracket()
    {
      Image image = null;
      switch( this.ThisData.Stiffeners.AddClmnWeb.type )
      {
        case StiffenersParams.AdditionalOnColumn.Type.none:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpBracketLowBracketWebHor();
          }
          else
          {
            image = Resources.StiffUpBracketLowBracket();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.plate:
          if( this.ThisData.Stiffeners.HorClmn.exist )
          {
            image = Resources.StiffUpBracketLowBracketWebHorPlate();
          }
          else
          {
            image = Resources.StiffUpBracketLowBracketWebPlate();
          }
          break;
        case StiffenersParams.AdditionalOnColumn.Type.diagonal:
          switch( this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type )
          {
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowBracketWebHorLeft();
              }
              else
              {
                image = Resources.StiffUpBracketLowBracketWebLeft();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowBracketWebHorRight();
              }
              else
              {
                image = Resources.StiffUpBracketLowBracketWebRight();
              }
              break;
            case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
              if( this.ThisData.Stiffeners.HorClmn.exist )
              {
                image = Resources.StiffUpBracketLowBracketWebHorDouble();
              }
              else
              {
                image = Resources.StiffUpBracketLowBracketWebDouble();
              }
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// Sends each of the nine bracket pairs to a web selector. Only four distinct selectors exist,
    /// because a vstiff side is drawn as if it had no bracket. An unknown bracket type returns null
    /// and no web overlay is drawn.
    /// </summary>
    private Image GetWebStiffenersImage()
    {
      Image image = null;
      switch( this.ThisData.BracketUpper.type )
      {
        case BracketParams.Type.none:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              image = GetWebImageUpNoneLowNone();
              break;
            case BracketParams.Type.vstiff:
              image = GetWebImageUpNoneLowStiff();
              break;
            case BracketParams.Type.bracket:
              image = GetWebImageUpNoneLowBracket();
              break;
          }
          break;
        case BracketParams.Type.bracket:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              image = GetWebImageUpBracketLowNone();
              break;
            case BracketParams.Type.bracket:
              image = GetWebImageUpBracketLowBracket();
              break;
            case BracketParams.Type.vstiff:
              image = GetWebImageUpBracketLowStiff();
              break;
          }
          break;
        case BracketParams.Type.vstiff:
          switch( this.ThisData.BracketLower.type )
          {
            case BracketParams.Type.none:
              image = GetWebImageUpStiffLowNone();
              break;
            case BracketParams.Type.bracket:
              image = GetWebImageUpStiffLowBracket();
              break;
            case BracketParams.Type.vstiff:
              image = GetWebImageUpStiffLowStiff();
              break;
          }
          break;
      }
      return image;
    }

    /// <summary>
    /// Decodes the selected index into the stored web type before anything is refreshed, because
    /// the preview, the enabled states and the material combos all read ThisData. An index of -1
    /// matches no case, so the data is left alone but the refresh still runs.
    /// </summary>
    private void Add_WebStiff_Type_Combo( object sender, EventArgs e )
    {
      ComboBox combo = sender as ComboBox;
      switch( combo.SelectedIndex )
      {
        case 0:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.none;
          break;
        case 1:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left;
          // The shared thickness box is reloaded from the diagonal's own thickness, so switching
          // between a plate and a diagonal never carries one element's value into the other.
          this.ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Diagonal.thick );
          break;
        case 2:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right;
          this.ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Diagonal.thick );
          break;
        case 3:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl;
          this.ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Diagonal.thick );
          break;
        case 4:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.plate;
          this.ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick );
          // Defaults run after the box is loaded. A plate thickness that was still zero therefore
          // becomes 0.010 and is written into editBox4 as well.
          UC_InitDefaultPlateParams();
          break;
      }
      UpdatePreviewImage();
      UC_FormBehaviorOfAdditional();
      UC_FormBehaviorMaterials();
    }

    /// <summary>
    /// Copies the check state into HorClmn.exist and enables or disables both thickness rows and
    /// the material label. OnDisableAction follows the same flag.
    /// </summary>
    private void Hor_Col_Stiff_Check( object sender, EventArgs e )
    {
      CheckBox checkBox = sender as CheckBox;
      this.ThisData.Stiffeners.HorClmn.exist = checkBox.Checked;
      bool isEnabled = checkBox.Checked;
      EOnDisable editEnable = isEnabled ? EOnDisable.Indeterminate : EOnDisable.Disabled;
      label6.Enabled = isEnabled;
      indexLabelTHU.Enabled = isEnabled;
      editBox1.Enabled = isEnabled;
      label5.Enabled = isEnabled;
      indexLabelTHD.Enabled = isEnabled;
      editBox2.Enabled = isEnabled;
      label2.Enabled = isEnabled;
      editBox2.OnDisableAction = editEnable;
      editBox1.OnDisableAction = editEnable;
      // A null EventArgs marks a call made from code by SetDialog_Common, which redraws the
      // preview itself later. User clicks arrive with real event args and redraw at once.
      if( e != null )
      {
        UpdatePreviewImage();
      }
      UC_FormBehaviorMaterials();
      ( (SteelConnectionExtension)this.ThisExtension ).GetStiffenerDetailsControl().UpdateEnabledStates();
    }

    /// <summary>
    /// Copies the check state into VerBeam.exist. When checked, each thickness row is enabled only
    /// on a side that has a bracket. When unchecked, both rows and the material label are disabled
    /// together.
    /// </summary>
    private void Ver_Beam_Stiff_Check( object sender, EventArgs e )
    {
      CheckBox checkBox = sender as CheckBox;
      this.ThisData.Stiffeners.VerBeam.exist = checkBox.Checked;
      if( checkBox.Checked )
      {
        UC_VisibilityVerBeamRightStiff_1BotPart();
        UC_VisibilityVerBeamLeftStiff_1TopPart();
        label8.Enabled = true;
      }
      else
      {
        editBox7.OnDisableAction = EOnDisable.Disabled;
        editBox8.OnDisableAction = EOnDisable.Disabled;

        label26.Enabled = false;
        indexLabelTVU.Enabled = false;
        editBox7.Enabled = false;

        label13.Enabled = false;
        indexLabelTVD.Enabled = false;
        editBox8.Enabled = false;
        label8.Enabled = false;
      }

      if( e != null )
      {
        UpdatePreviewImage();
      }
      UC_FormBehaviorMaterials();
      ( (SteelConnectionExtension)this.ThisExtension ).GetStiffenerDetailsControl().UpdateEnabledStates();
    }

    /// <summary>
    /// Enables label13, indexLabelTVD and editBox8 only when vertical beam stiffeners exist and the
    /// lower side has a bracket. OnDisableAction follows the same flag.
    /// </summary>
    private void UC_VisibilityVerBeamLeftStiff_1TopPart()
    {
      bool isEnabled = this.ThisData.Stiffeners.VerBeam.exist
                    && this.ThisData.BracketLower.type == BracketParams.Type.bracket;
      EOnDisable editEnable = isEnabled ? EOnDisable.Indeterminate : EOnDisable.Disabled;

      label13.Enabled = isEnabled;
      indexLabelTVD.Enabled = isEnabled;
      editBox8.Enabled = isEnabled;
      editBox8.OnDisableAction = editEnable;
    }

    /// <summary>
    /// Same rule for editBox7 and its labels, keyed on the upper bracket.
    /// </summary>
    private void UC_VisibilityVerBeamRightStiff_1BotPart()
    {
      bool isEnabled = this.ThisData.Stiffeners.VerBeam.exist
                    && this.ThisData.BracketUpper.type == BracketParams.Type.bracket;
      EOnDisable editEnable = isEnabled ? EOnDisable.Indeterminate : EOnDisable.Disabled;
      label26.Enabled = isEnabled;
      indexLabelTVU.Enabled = isEnabled;
      editBox7.Enabled = isEnabled;
      editBox7.OnDisableAction = editEnable;
    }

    /// <summary>
    /// Runs each time the panel is shown or hidden. It re-reads the bracket types, so the
    /// vertical-stiffener check box is enabled only while the panel is visible and at least one
    /// side has a bracket. The per-side rows and the material combos are re-evaluated on both show
    /// and hide.
    /// </summary>
    private void UserControlStiffeners_VisibleChanged( object sender, EventArgs e )
    {
      if( this.Visible )
      {
        if( this.ThisData.BracketLower.type == BracketParams.Type.bracket || this.ThisData.BracketUpper.type == BracketParams.Type.bracket )
        {
          checkBox3.Enabled = true;
        }
        else
        {
          checkBox3.Enabled = false;
        }
      }
      else
      {
        checkBox3.Enabled = false;
      }
      UC_VisibilityVerBeamRightStiff_1BotPart();
      UC_VisibilityVerBeamLeftStiff_1TopPart();
      UC_FormBehaviorMaterials();
    }

    /// <summary>
    /// Stores the bilateral flag and redraws, since the flag decides between the one-plate and
    /// two-plate overlays.
    /// </summary>
    private void Bilateral_Check( object sender, EventArgs e )
    {
      this.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral =
            ( sender as CheckBox ).Checked;
      UpdatePreviewImage();
    }

    /// <summary>
    /// Registers the seven length edit boxes with DFM so that their values are converted between
    /// base and display units. The two horizontal-stiffener thicknesses have a minimum of -1e-12,
    /// so zero is accepted. The other five use +1e-12, so their values must be positive.
    /// </summary>
    protected override void InitializeControl_Common()
    {
      SteelConnectionExtension x_extension = (SteelConnectionExtension)this.ThisExtension;
      REXUnits.EnumUnits lenUnits = REXUnits.EnumUnits.Length;

      ThisExtension.DFM.AddUnitObject( editBox1, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox2, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox7, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox8, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox27, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox30, lenUnits, 1 );
      ThisExtension.DFM.AddUnitObject( editBox4, lenUnits, 1 );
      ThisExtension.DFM.SetBaseMinValue( editBox1, true, -1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox2, true, -1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox7, true, +1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox8, true, +1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox27, true, +1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox30, true, +1e-12 );
      ThisExtension.DFM.SetBaseMinValue( editBox4, true, +1e-12 );
    }

    /// <summary>
    /// Reads the controls back into ThisData. The plate size and the web material are stored only
    /// for the type held at entry, and editBox4 goes to the diagonal or the plate thickness by that
    /// same type. The combo index is decoded last and can then overwrite the type.
    /// </summary>
    protected override void SetData_Common()
    {
      this.ThisData.Stiffeners.HorClmn.upThick = ThisExtension.DFM.GetDataBase( editBox1 );
      this.ThisData.Stiffeners.HorClmn.downThick = ThisExtension.DFM.GetDataBase( editBox2 );
      this.ThisData.Stiffeners.VerBeam.upThick = ThisExtension.DFM.GetDataBase( editBox7 );
      this.ThisData.Stiffeners.VerBeam.downThick = ThisExtension.DFM.GetDataBase( editBox8 );

      // Text is read rather than SelectedItem. With no selection, this stores an empty name.
      this.ThisData.Stiffeners.HorClmn.materialName = commComboBox1.Text;
      this.ThisData.Stiffeners.VerBeam.materialName = commComboBox2.Text;

      if( this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate )
      {
        this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY = ThisExtension.DFM.GetDataBase( editBox27 );
        this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimX = ThisExtension.DFM.GetDataBase( editBox30 );
        this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.materialName = commComboBox3.Text;
      }
      // The bilateral flag is stored whatever the web type is, so it survives switching away from
      // a plate and back.
      this.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral = checkBox4.Checked;

      this.ThisData.Stiffeners.HorClmn.exist = checkBox1.Checked;
      this.ThisData.Stiffeners.VerBeam.exist = checkBox3.Checked;

      if( this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.diagonal )
      {
        this.ThisData.Stiffeners.AddClmnWeb.Diagonal.thick = ThisExtension.DFM.GetDataBase( editBox4 );
        this.ThisData.Stiffeners.AddClmnWeb.Diagonal.materialName = commComboBox3.Text;
      }
      else
      {
        this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick = ThisExtension.DFM.GetDataBase( editBox4 );
      }

      // Same index table as Add_WebStiff_Type_Combo. An index of -1 leaves the stored type as it
      // is.
      switch( comboBoxAddStiff.SelectedIndex )
      {
        case 0:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.none;
          break;
        case 1:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left;
          break;
        case 2:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right;
          break;
        case 3:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.diagonal;
          this.ThisData.Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl;
          break;
        case 4:
          this.ThisData.Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.plate;
          break;
      }
    }

    /// <summary>
    /// Pushes ThisData into the controls. The order matters: the check boxes and handlers set the
    /// enabled states, then UC_FormImageLists re-selects the web type, which fires its handler. The
    /// material combos are filled last so that their selection reflects the final type.
    /// </summary>
    protected override void SetDialog_Common()
    {
      ThisExtension.DFM.SetDataBase( editBox1, this.ThisData.Stiffeners.HorClmn.upThick );
      ThisExtension.DFM.SetDataBase( editBox2, this.ThisData.Stiffeners.HorClmn.downThick );
      ThisExtension.DFM.SetDataBase( editBox7, this.ThisData.Stiffeners.VerBeam.upThick );
      ThisExtension.DFM.SetDataBase( editBox8, this.ThisData.Stiffeners.VerBeam.downThick );
      ThisExtension.DFM.SetDataBase( editBox27, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimY );
      ThisExtension.DFM.SetDataBase( editBox30, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.dimX );
      if( this.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.diagonal )
      {
        ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Diagonal.thick );
      }
      else
      {
        ThisExtension.DFM.SetDataBase( editBox4, this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.thick );
      }

      // Setting Checked fires CheckedChanged only when the value actually changes.
      checkBox4.Checked = this.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral;
      checkBox1.Checked = this.ThisData.Stiffeners.HorClmn.exist;
      checkBox3.Checked = this.ThisData.Stiffeners.VerBeam.exist;

      // The handlers are called directly with null args so the enabled states are applied even
      // when the check state did not change and no event fired.
      Hor_Col_Stiff_Check( checkBox1, null );
      Ver_Beam_Stiff_Check( checkBox3, null );
      UC_FormImageLists( this.ThisConnectionExtension.CodeNumber );
      this.UpdatePreviewImage();
      UC_FormBehaviorOfAdditional();

      #region Поиск материалов в комбобоксах
      // All three combos are refilled from the same material list. Setting SelectedIndex to 0
      // needs at least one available material, otherwise it throws.
      commComboBox1.Items.Clear();
      commComboBox2.Items.Clear();
      commComboBox3.Items.Clear();
      commComboBox1.Items.AddRange( this.ThisData.Global.availableMaterials );
      commComboBox2.Items.AddRange( this.ThisData.Global.availableMaterials );
      commComboBox3.Items.AddRange( this.ThisData.Global.availableMaterials );
      commComboBox1.SelectedIndex = 0;
      commComboBox2.SelectedIndex = 0;
      commComboBox3.SelectedIndex = 0;
      #endregion

      // Without a default material, each combo shows the component's stored name. The Tag is
      // updated only when that name was found in the list.
      if( !this.ThisData.Global.isDefComponentMaterialSet )
      {
        commComboBox1.SelectedItem = this.ThisData.Stiffeners.HorClmn.materialName;
        if( commComboBox1.SelectedIndex != -1 ) { commComboBox1.Tag = commComboBox1.SelectedIndex; }
        commComboBox2.SelectedItem = this.ThisData.Stiffeners.VerBeam.materialName;
        if( commComboBox2.SelectedIndex != -1 ) { commComboBox2.Tag = commComboBox2.SelectedIndex; }
        switch( this.ThisData.Stiffeners.AddClmnWeb.type )
        {
          case StiffenersParams.AdditionalOnColumn.Type.diagonal:
            commComboBox3.SelectedItem = this.ThisData.Stiffeners.AddClmnWeb.Diagonal.materialName;
            break;
          case StiffenersParams.AdditionalOnColumn.Type.plate:
            commComboBox3.SelectedItem = this.ThisData.Stiffeners.AddClmnWeb.Plate.Dimens.materialName;
            break;
          case StiffenersParams.AdditionalOnColumn.Type.none:
            // With no extra web element there is no material to show, so the selection is cleared.
            commComboBox3.SelectedIndex = -1;
            break;
        }
      }
      else
      {
        // With a default material set, all three combos show that one name instead of the stored
        // ones.
        commComboBox1.SelectedItem = this.ThisData.Global.defComponentMaterialName;
        commComboBox2.SelectedItem = this.ThisData.Global.defComponentMaterialName;
        commComboBox3.SelectedItem = this.ThisData.Global.defComponentMaterialName;
      }

      // Enabled states are applied again now that the combos hold their final items and
      // selections.
      UC_FormBehaviorMaterials();

      UC_FormVisibility( this.ThisMainExtension.CodeNumber );
    }

    /// <summary>
    /// Control texts are set by the shared ControlStateUpdater, not by this class.
    /// </summary>
    protected override void SetLayout_Common()
    {
      ControlStateUpdater.SetUserControlTexts( (SteelConnectionExtension)this.ThisExtension, this );
    }
  }
}
