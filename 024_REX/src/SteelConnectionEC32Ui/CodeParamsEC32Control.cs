/*
 * A WinForms panel that edits the parameters held in ThisData.EC32Params: two lengths, two
 * factors, a shear category, a global analysis type and a frame type. InitializeComponent builds
 * three group boxes from resources, and InitializeControl_Common registers the four edit boxes
 * with DFM for units and a lower bound. SetDialog_Common copies stored values into the controls
 * and SetData_Common copies them back. The click and selection handlers also write each choice
 * into the same parameters object at once, so those fields change both while the user clicks and
 * again on SetData.
 */
namespace SteelConnectionEC32Ui;

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using static REX.DSteelConnB2CEP.Data;
using ExtensionAccessor;
using LayoutSupport;
using ExtensionControls;

internal class CodeParamsEC32Control : ExtensionControlBase
{
private global::System.ComponentModel.IContainer components;
private global::System.Windows.Forms.GroupBox globalAnalTypeGroupBox;
private global::System.Windows.Forms.RadioButton plasticRadioButton;
private global::System.Windows.Forms.RadioButton elasticPlasticRadioButton;
private global::System.Windows.Forms.RadioButton elasticRadioButton;
private global::System.Windows.Forms.GroupBox paramRigidGroupBox;
private global::System.Windows.Forms.Label calculLengthLabel;
private global::System.Windows.Forms.Label realLengthLabel;
private global::System.Windows.Forms.RadioButton swayFrameRadioButton;
private global::System.Windows.Forms.RadioButton frameBraceRadioButton;
private global::System.Windows.Forms.Label frameTypeLabel;
private global::Autodesk.REX.Controls.REXEditBox calculLengthEdit;
private global::Autodesk.REX.Controls.REXEditBox realLengthEdit;
private global::System.Windows.Forms.GroupBox diffParametersGroupBox;
private global::System.Windows.Forms.Label factorLabel;
private global::System.Windows.Forms.Label shearFactorLabel;
private global::System.Windows.Forms.Label categoryOnShearLabel;
private global::System.Windows.Forms.ComboBox categoryOnShearComboBox;
private global::Autodesk.REX.Controls.REXEditBox factorEdit;
private global::Autodesk.REX.Controls.REXEditBox shearFactorEdit;
private global::REX.Common.Engine.Controls.REXIndexLabel ksIndexLabel;
private global::REX.Common.Engine.Controls.REXIndexLabel mikroIndexLabel;
private global::System.Windows.Forms.Label table3_6Label;
private global::System.Windows.Forms.Label table3_7Label;
private global::System.Windows.Forms.Label part3_4_1Label;

public CodeParamsEC32Control ( REXExtension Ext) : base( Ext)
{
InitializeComponent();
// The controls are created first, so anything InitializeControl reaches through the fields finds
// them non-null.
InitializeControl();
}

protected override void Dispose(bool disposing)
{
// The components field is never assigned in this class, so the null check keeps disposal from
// throwing.
if ( disposing && components != null )
{
components.Dispose();
}
base.Dispose(disposing);
}

/// <summary>
/// The combo box gets three items loaded from resource strings. Their order matters, because
/// indices 0, 1 and 2 are mapped to the shear categories "1", "2" and "3" elsewhere.
/// </summary>
private void InitializeComponent()
{
global::System.ComponentModel.ComponentResourceManager componentResourceManager = new global::System.ComponentModel.ComponentResourceManager(typeof(CodeParamsEC32Control));
globalAnalTypeGroupBox = new global::System.Windows.Forms.GroupBox();
plasticRadioButton = new global::System.Windows.Forms.RadioButton();
elasticPlasticRadioButton = new global::System.Windows.Forms.RadioButton();
elasticRadioButton = new global::System.Windows.Forms.RadioButton();
paramRigidGroupBox = new global::System.Windows.Forms.GroupBox();
calculLengthEdit = new global::Autodesk.REX.Controls.REXEditBox();
realLengthEdit = new global::Autodesk.REX.Controls.REXEditBox();
calculLengthLabel = new global::System.Windows.Forms.Label();
realLengthLabel = new global::System.Windows.Forms.Label();
swayFrameRadioButton = new global::System.Windows.Forms.RadioButton();
frameBraceRadioButton = new global::System.Windows.Forms.RadioButton();
frameTypeLabel = new global::System.Windows.Forms.Label();
diffParametersGroupBox = new global::System.Windows.Forms.GroupBox();
table3_6Label = new global::System.Windows.Forms.Label();
table3_7Label = new global::System.Windows.Forms.Label();
part3_4_1Label = new global::System.Windows.Forms.Label();
ksIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
mikroIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
categoryOnShearComboBox = new global::System.Windows.Forms.ComboBox();
factorEdit = new global::Autodesk.REX.Controls.REXEditBox();
shearFactorEdit = new global::Autodesk.REX.Controls.REXEditBox();
factorLabel = new global::System.Windows.Forms.Label();
shearFactorLabel = new global::System.Windows.Forms.Label();
categoryOnShearLabel = new global::System.Windows.Forms.Label();
globalAnalTypeGroupBox.SuspendLayout();
paramRigidGroupBox.SuspendLayout();
diffParametersGroupBox.SuspendLayout();
SuspendLayout();
globalAnalTypeGroupBox.Controls.Add(plasticRadioButton);
globalAnalTypeGroupBox.Controls.Add(elasticPlasticRadioButton);
globalAnalTypeGroupBox.Controls.Add(elasticRadioButton);
globalAnalTypeGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
componentResourceManager.ApplyResources(globalAnalTypeGroupBox, "globalAnalTypeGroupBox");
globalAnalTypeGroupBox.Name = "globalAnalTypeGroupBox";
globalAnalTypeGroupBox.TabStop = false;
componentResourceManager.ApplyResources(plasticRadioButton, "analType1RadioButton3");
plasticRadioButton.Name = "analType1RadioButton3";
plasticRadioButton.TabStop = true;
plasticRadioButton.UseVisualStyleBackColor = true;
plasticRadioButton.Click += new global::System.EventHandler(PlasticRadioButton_Click);
componentResourceManager.ApplyResources(elasticPlasticRadioButton, "analType1RadioButton2");
elasticPlasticRadioButton.Name = "analType1RadioButton2";
elasticPlasticRadioButton.TabStop = true;
elasticPlasticRadioButton.UseVisualStyleBackColor = true;
elasticPlasticRadioButton.Click += new global::System.EventHandler(ElasticPlasticRadioButton_Click);
componentResourceManager.ApplyResources(elasticRadioButton, "analType1RadioButton");
elasticRadioButton.Name = "analType1RadioButton";
elasticRadioButton.TabStop = true;
elasticRadioButton.UseVisualStyleBackColor = true;
elasticRadioButton.Click += new global::System.EventHandler(ElasticRadioButton_Click);
paramRigidGroupBox.Controls.Add(calculLengthEdit);
paramRigidGroupBox.Controls.Add(realLengthEdit);
paramRigidGroupBox.Controls.Add(calculLengthLabel);
paramRigidGroupBox.Controls.Add(realLengthLabel);
paramRigidGroupBox.Controls.Add(swayFrameRadioButton);
paramRigidGroupBox.Controls.Add(frameBraceRadioButton);
paramRigidGroupBox.Controls.Add(frameTypeLabel);
paramRigidGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
componentResourceManager.ApplyResources(paramRigidGroupBox, "paramRigidGroupBox");
paramRigidGroupBox.Name = "paramRigidGroupBox";
paramRigidGroupBox.TabStop = false;
calculLengthEdit.BackColor = global::System.Drawing.Color.LightCoral;
calculLengthEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
calculLengthEdit.ColorBackgroundNeutral = global::System.Drawing.SystemColors.Window;
calculLengthEdit.ColorBackgroundStandard = global::System.Drawing.Color.LightGray;
calculLengthEdit.Complex = false;
calculLengthEdit.ComplexSeparator = "\u00A0";
calculLengthEdit.ComplexSpaceSeparator = false;
calculLengthEdit.ComplexUnitOnEnd = false;
calculLengthEdit.CorrectValue = "";
calculLengthEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.Double;
calculLengthEdit.Epsilon = 0.0;
calculLengthEdit.InvalidCharacters = "";
componentResourceManager.ApplyResources(calculLengthEdit, "CalculLengthEdit");
calculLengthEdit.MaxTokens = 0;
calculLengthEdit.MinTokens = 0;
calculLengthEdit.Name = "CalculLengthEdit";
calculLengthEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.None;
calculLengthEdit.OriginalTextOnEnter = true;
calculLengthEdit.RangeMax = 0.0;
calculLengthEdit.RangeMin = 0.0;
calculLengthEdit.RememberCorrect = true;
calculLengthEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.None;
calculLengthEdit.RoundingIncrement = 0.01;
calculLengthEdit.Separator = ",";
calculLengthEdit.Tag = "UC_SectionDim";
realLengthEdit.BackColor = global::System.Drawing.Color.LightCoral;
realLengthEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
realLengthEdit.ColorBackgroundNeutral = global::System.Drawing.SystemColors.Window;
realLengthEdit.ColorBackgroundStandard = global::System.Drawing.Color.LightGray;
realLengthEdit.Complex = false;
realLengthEdit.ComplexSeparator = "\u00A0";
realLengthEdit.ComplexSpaceSeparator = false;
realLengthEdit.ComplexUnitOnEnd = false;
realLengthEdit.CorrectValue = "";
realLengthEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.Double;
realLengthEdit.Epsilon = 0.0;
realLengthEdit.InvalidCharacters = "";
componentResourceManager.ApplyResources(realLengthEdit, "RealLengthEdit");
realLengthEdit.MaxTokens = 0;
realLengthEdit.MinTokens = 0;
realLengthEdit.Name = "RealLengthEdit";
realLengthEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.None;
realLengthEdit.OriginalTextOnEnter = true;
realLengthEdit.RangeMax = 0.0;
realLengthEdit.RangeMin = 0.0;
realLengthEdit.RememberCorrect = true;
realLengthEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.None;
realLengthEdit.RoundingIncrement = 0.01;
realLengthEdit.Separator = ",";
realLengthEdit.Tag = "UC_SectionDim";
componentResourceManager.ApplyResources(calculLengthLabel, "CalculLengthLabel");
calculLengthLabel.Name = "CalculLengthLabel";
componentResourceManager.ApplyResources(realLengthLabel, "RealLengthLabel");
realLengthLabel.Name = "RealLengthLabel";
componentResourceManager.ApplyResources(swayFrameRadioButton, "SwayFrameRadioButton");
swayFrameRadioButton.Name = "SwayFrameRadioButton";
swayFrameRadioButton.TabStop = true;
swayFrameRadioButton.UseVisualStyleBackColor = true;
swayFrameRadioButton.Click += new global::System.EventHandler(SwayFrameRadioButton_Click);
componentResourceManager.ApplyResources(frameBraceRadioButton, "FrameBraceRadioButton");
frameBraceRadioButton.Name = "FrameBraceRadioButton";
frameBraceRadioButton.TabStop = true;
frameBraceRadioButton.UseVisualStyleBackColor = true;
frameBraceRadioButton.Click += new global::System.EventHandler(FrameBraceRadioButton_Click);
componentResourceManager.ApplyResources(frameTypeLabel, "FrameTypeLabel");
frameTypeLabel.Name = "FrameTypeLabel";
diffParametersGroupBox.Controls.Add(table3_6Label);
diffParametersGroupBox.Controls.Add(table3_7Label);
diffParametersGroupBox.Controls.Add(part3_4_1Label);
diffParametersGroupBox.Controls.Add(ksIndexLabel);
diffParametersGroupBox.Controls.Add(mikroIndexLabel);
diffParametersGroupBox.Controls.Add(categoryOnShearComboBox);
diffParametersGroupBox.Controls.Add(factorEdit);
diffParametersGroupBox.Controls.Add(shearFactorEdit);
diffParametersGroupBox.Controls.Add(factorLabel);
diffParametersGroupBox.Controls.Add(shearFactorLabel);
diffParametersGroupBox.Controls.Add(categoryOnShearLabel);
diffParametersGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
componentResourceManager.ApplyResources(diffParametersGroupBox, "DiffParametersGroupBox");
diffParametersGroupBox.Name = "DiffParametersGroupBox";
diffParametersGroupBox.TabStop = false;
componentResourceManager.ApplyResources(table3_6Label, "Table3_6_Label");
table3_6Label.Name = "Table3_6_Label";
componentResourceManager.ApplyResources(table3_7Label, "Table3_7_Label");
table3_7Label.Name = "Table3_7_Label";
componentResourceManager.ApplyResources(part3_4_1Label, "Part3_4_1_Label");
part3_4_1Label.Name = "Part3_4_1_Label";
ksIndexLabel.IndexCoeff = 0.9;
ksIndexLabel.LeftAlign = false;
componentResourceManager.ApplyResources(ksIndexLabel, "ksIndexLabel");
ksIndexLabel.Name = "ksIndexLabel";
mikroIndexLabel.IndexCoeff = 0.9;
mikroIndexLabel.LeftAlign = false;
componentResourceManager.ApplyResources(mikroIndexLabel, "mikroIndexLabel");
mikroIndexLabel.Name = "mikroIndexLabel";
categoryOnShearComboBox.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
categoryOnShearComboBox.FormattingEnabled = true;
object[] items = new object[] { componentResourceManager.GetString("CategoryOnSherComboBox.Items"), componentResourceManager.GetString("CategoryOnSherComboBox.Items1"), componentResourceManager.GetString("CategoryOnSherComboBox.Items2") };
categoryOnShearComboBox.Items.AddRange(items);
componentResourceManager.ApplyResources(categoryOnShearComboBox, "CategoryOnSherComboBox");
categoryOnShearComboBox.Name = "CategoryOnSherComboBox";
categoryOnShearComboBox.SelectedIndexChanged += new global::System.EventHandler(CategoryOnShearComboBox_SelectedIndexChanged);
factorEdit.BackColor = global::System.Drawing.Color.LightCoral;
factorEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
factorEdit.ColorBackgroundNeutral = global::System.Drawing.SystemColors.Window;
factorEdit.ColorBackgroundStandard = global::System.Drawing.Color.LightGray;
factorEdit.Complex = false;
factorEdit.ComplexSeparator = "\u00A0";
factorEdit.ComplexSpaceSeparator = false;
factorEdit.ComplexUnitOnEnd = false;
factorEdit.CorrectValue = "";
factorEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.Double;
factorEdit.Epsilon = 0.0;
factorEdit.InvalidCharacters = "";
componentResourceManager.ApplyResources(factorEdit, "FactorEdit");
factorEdit.MaxTokens = 0;
factorEdit.MinTokens = 0;
factorEdit.Name = "FactorEdit";
factorEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.None;
factorEdit.OriginalTextOnEnter = true;
factorEdit.RangeMax = 0.0;
factorEdit.RangeMin = 0.0;
factorEdit.RememberCorrect = true;
factorEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.None;
factorEdit.RoundingIncrement = 0.01;
factorEdit.Separator = ",";
factorEdit.Tag = "UC_None";
shearFactorEdit.BackColor = global::System.Drawing.Color.LightCoral;
shearFactorEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
shearFactorEdit.ColorBackgroundNeutral = global::System.Drawing.SystemColors.Window;
shearFactorEdit.ColorBackgroundStandard = global::System.Drawing.Color.LightGray;
shearFactorEdit.Complex = false;
shearFactorEdit.ComplexSeparator = "\u00A0";
shearFactorEdit.ComplexSpaceSeparator = false;
shearFactorEdit.ComplexUnitOnEnd = false;
shearFactorEdit.CorrectValue = "";
shearFactorEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.Double;
shearFactorEdit.Epsilon = 0.0;
shearFactorEdit.InvalidCharacters = "";
componentResourceManager.ApplyResources(shearFactorEdit, "ShearFactorEdit");
shearFactorEdit.MaxTokens = 0;
shearFactorEdit.MinTokens = 0;
shearFactorEdit.Name = "ShearFactorEdit";
shearFactorEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.None;
shearFactorEdit.OriginalTextOnEnter = true;
shearFactorEdit.RangeMax = 0.0;
shearFactorEdit.RangeMin = 0.0;
shearFactorEdit.RememberCorrect = true;
shearFactorEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.None;
shearFactorEdit.RoundingIncrement = 0.01;
shearFactorEdit.Separator = ",";
shearFactorEdit.Tag = "UC_None";
componentResourceManager.ApplyResources(factorLabel, "FactorLabel");
factorLabel.Name = "FactorLabel";
componentResourceManager.ApplyResources(shearFactorLabel, "ShearFactorLabel");
shearFactorLabel.Name = "ShearFactorLabel";
componentResourceManager.ApplyResources(categoryOnShearLabel, "CategoryOnShearLabel");
categoryOnShearLabel.Name = "CategoryOnShearLabel";
componentResourceManager.ApplyResources(this, "$this");
AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
Controls.Add(diffParametersGroupBox);
Controls.Add(paramRigidGroupBox);
Controls.Add(globalAnalTypeGroupBox);
Name = "UserControlCodeParamsEC32";
globalAnalTypeGroupBox.ResumeLayout(false);
globalAnalTypeGroupBox.PerformLayout();
paramRigidGroupBox.ResumeLayout(false);
paramRigidGroupBox.PerformLayout();
diffParametersGroupBox.ResumeLayout(false);
diffParametersGroupBox.PerformLayout();
ResumeLayout(false);
}

private void FrameBraceRadioButton_Click(object sender, System.EventArgs e)
{
ThisData.EC32Params.FrameType = ParamEC32.JointFrameType.braced;
}

private void SwayFrameRadioButton_Click(object sender, System.EventArgs e)
{
ThisData.EC32Params.FrameType = ParamEC32.JointFrameType.sway;
}

private void ElasticRadioButton_Click(object sender, System.EventArgs e)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.elastic;
}

private void ElasticPlasticRadioButton_Click(object sender, System.EventArgs e)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.elastic_plastic;
}

private void PlasticRadioButton_Click(object sender, System.EventArgs e)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.plastic;
}

private void CategoryOnShearComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
{
var comboBox = sender as ComboBox;
// Index 0 disables both factor fields and a higher index enables them. An index of -1, meaning no
// selection, disables them without storing anything. For example, index 1 stores "2" and enables
// the fields.
var controlsEnabled = comboBox.SelectedIndex > 0;
if (comboBox.SelectedIndex >= 0)
{
ThisData.EC32Params.ShearCtg = (comboBox.SelectedIndex + 1).ToString();
}
shearFactorLabel.Enabled = controlsEnabled;
shearFactorEdit.Enabled = controlsEnabled;
// A disabled factor edit clears its text, so a stale factor is not shown for category 1.
shearFactorEdit.OnDisableAction = controlsEnabled ? EOnDisable.None : EOnDisable.ClearText;
factorLabel.Enabled = controlsEnabled;
factorEdit.Enabled = controlsEnabled;
factorEdit.OnDisableAction = controlsEnabled ? EOnDisable.None : EOnDisable.ClearText;
}

protected override void InitializeControl_Common()
{
// Both lengths are in millimetres and both factors are unitless. Each of the four edits gets a
// minimum base value of 1E-12.
EnumUnits enumUnits = EnumUnits.EU_Length_mm;
ThisExtension.DFM.AddUnitObject(realLengthEdit, enumUnits, 1);
ThisExtension.DFM.AddUnitObject(calculLengthEdit, enumUnits, 1);
ThisExtension.DFM.AddUnitObject(shearFactorEdit, EnumUnits.EU_Arbitrary, 1);
ThisExtension.DFM.AddUnitObject(factorEdit, EnumUnits.EU_Arbitrary, 1);
ThisExtension.DFM.SetBaseMinValue(realLengthEdit, true, 1E-12);
ThisExtension.DFM.SetBaseMinValue(calculLengthEdit, true, 1E-12);
ThisExtension.DFM.SetBaseMinValue(shearFactorEdit, true, 1E-12);
ThisExtension.DFM.SetBaseMinValue(factorEdit, true, 1E-12);
}

protected override object Query_Common(string query, params object[] objs)
{
// No query is handled; every query returns null.
return null;
}

protected override void SetData_Common()
{
// The values are read through DFM in base units, so they match what SetDialog_Common wrote with
// SetDataBase.
ThisData.EC32Params.Length = ThisExtension.DFM.GetDataBase(realLengthEdit);
ThisData.EC32Params.LengthCalc = ThisExtension.DFM.GetDataBase(calculLengthEdit);
ThisData.EC32Params.Mi = ThisExtension.DFM.GetDataBase(shearFactorEdit);
ThisData.EC32Params.Ks = ThisExtension.DFM.GetDataBase(factorEdit);
// With no selection (-1), ShearCtg keeps its previous value.
switch (categoryOnShearComboBox.SelectedIndex)
{
case 0:
ThisData.EC32Params.ShearCtg = "1";
break;
case 1:
ThisData.EC32Params.ShearCtg = "2";
break;
case 2:
ThisData.EC32Params.ShearCtg = "3";
break;
}
// If no radio button in a group is checked, the matching stored type stays as it was.
if ( elasticRadioButton.Checked)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.elastic;
}
if ( elasticPlasticRadioButton.Checked)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.elastic_plastic;
}
if ( plasticRadioButton.Checked)
{
ThisData.EC32Params.GlobAnalType = ParamEC32.GlobalAnalysisType.plastic;
}
if ( frameBraceRadioButton.Checked)
{
ThisData.EC32Params.FrameType = ParamEC32.JointFrameType.braced;
}
if ( swayFrameRadioButton.Checked)
{
ThisData.EC32Params.FrameType = ParamEC32.JointFrameType.sway;
}
}

protected override void SetDialog_Common()
{
ThisExtension.DFM.SetDataBase(realLengthEdit, ThisData.EC32Params.Length);
ThisExtension.DFM.SetDataBase(calculLengthEdit, ThisData.EC32Params.LengthCalc);
ThisExtension.DFM.SetDataBase(shearFactorEdit, ThisData.EC32Params.Mi);
ThisExtension.DFM.SetDataBase(factorEdit, ThisData.EC32Params.Ks);
// Setting Checked in code does not raise Click, so the click handlers do not run here.
elasticRadioButton.Checked = ThisData.EC32Params.GlobAnalType == ParamEC32.GlobalAnalysisType.elastic;
elasticPlasticRadioButton.Checked = ThisData.EC32Params.GlobAnalType == ParamEC32.GlobalAnalysisType.elastic_plastic;
plasticRadioButton.Checked = ThisData.EC32Params.GlobAnalType == ParamEC32.GlobalAnalysisType.plastic;
frameBraceRadioButton.Checked = ThisData.EC32Params.FrameType == ParamEC32.JointFrameType.braced;
swayFrameRadioButton.Checked = ThisData.EC32Params.FrameType == ParamEC32.JointFrameType.sway;
// A value outside "1" to "3" leaves the current selection. Choosing a new index raises
// SelectedIndexChanged, which writes ShearCtg back and refreshes the factor fields. Re-selecting
// the same index does not, so their enabled state is left unchanged.
var text = ThisData.EC32Params.ShearCtg;
switch (text)
{
case "1":
categoryOnShearComboBox.SelectedIndex = 0;
break;
case "2":
categoryOnShearComboBox.SelectedIndex = 1;
break;
case "3":
categoryOnShearComboBox.SelectedIndex = 2;
break;
}
}

protected override void SetLayout_Common()
{
// The cast throws InvalidCastException if the extension is not a SteelConnectionExtension.
ControlStateUpdater.SetUserControlTexts((SteelConnectionExtension)ThisExtension, this);
}

static CodeParamsEC32Control()
{
}
}
