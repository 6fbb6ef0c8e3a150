using System;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ImageComboControls;

namespace Connections.Brackets
{
    partial class BracketsControl
    {
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();

            base.Dispose(disposing);
        }
        #region " Komponenten-Designer generierter Code "

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BracketsControl));
            this.upGroup = new System.Windows.Forms.GroupBox();
            this.auIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.tfuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.twuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.luIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.huIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.upBracketMaterialLabel = new System.Windows.Forms.Label();
            this.upBracketMaterial = new System.Windows.Forms.ComboBox();
            this.upWidthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upWidthLabel = new System.Windows.Forms.Label();
            this.upTypeCombo = new ImageComboBox();
            this.upHeightLabel = new System.Windows.Forms.Label();
            this.upTypeLabel = new System.Windows.Forms.Label();
            this.upHeightEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upFlangeLabel = new System.Windows.Forms.Label();
            this.upLengthLabel = new System.Windows.Forms.Label();
            this.upAngleLabel = new System.Windows.Forms.Label();
            this.upWebLabel = new System.Windows.Forms.Label();
            this.upLengthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upFlangeEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upAngleEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upWebEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upStiffPlateGroup = new System.Windows.Forms.GroupBox();
            this.tpuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wpuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.lpuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.upStiffPlateMaterialLabel = new System.Windows.Forms.Label();
            this.upStiffPlateMaterial = new System.Windows.Forms.ComboBox();
            this.upStiffPlateCheckBox = new System.Windows.Forms.CheckBox();
            this.upStiffPlateWidthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upStiffPlateWidthLabel = new System.Windows.Forms.Label();
            this.upStiffPlateLengthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upStiffPlateLengthLabel = new System.Windows.Forms.Label();
            this.upStiffPlateThickLabel = new System.Windows.Forms.Label();
            this.upStiffPlateThickEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upTypeImageList = new System.Windows.Forms.ImageList(this.components);
            this.downTypeImageList = new System.Windows.Forms.ImageList(this.components);
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.downGroup = new System.Windows.Forms.GroupBox();
            this.adIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.tfdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.twdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.ldIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.hdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.downBracketMaterialLabel = new System.Windows.Forms.Label();
            this.downBracketMaterial = new System.Windows.Forms.ComboBox();
            this.downWidthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downWidthLabel = new System.Windows.Forms.Label();
            this.downTypeCombo = new ImageComboBox();
            this.downHeightLabel = new System.Windows.Forms.Label();
            this.downTypeLabel = new System.Windows.Forms.Label();
            this.downHeightEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downFlangeLabel = new System.Windows.Forms.Label();
            this.downLengthLabel = new System.Windows.Forms.Label();
            this.downAngleLabel = new System.Windows.Forms.Label();
            this.downWebLabel = new System.Windows.Forms.Label();
            this.downLengthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downFlangeEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downAngleEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downWebEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downStiffPlateGroup = new System.Windows.Forms.GroupBox();
            this.tpdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wpdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.lpdIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.downStiffPlateMaterialLabel = new System.Windows.Forms.Label();
            this.downStiffPlateMaterial = new System.Windows.Forms.ComboBox();
            this.downStiffPlateCheckBox = new System.Windows.Forms.CheckBox();
            this.downStiffPlateWidthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downStiffPlateWidthLabel = new System.Windows.Forms.Label();
            this.downStiffPlateLengthEdit = new Autodesk.REX.Controls.REXEditBox();
            this.downStiffPlateLengthLabel = new System.Windows.Forms.Label();
            this.downStiffPlateThickLabel = new System.Windows.Forms.Label();
            this.downStiffPlateThickEdit = new Autodesk.REX.Controls.REXEditBox();
            this.upGroup.SuspendLayout();
            this.upStiffPlateGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.downGroup.SuspendLayout();
            this.downStiffPlateGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // upGroup
            // 
            this.upGroup.Controls.Add(this.auIndexLabel);
            this.upGroup.Controls.Add(this.tfuIndexLabel);
            this.upGroup.Controls.Add(this.twuIndexLabel);
            this.upGroup.Controls.Add(this.wuIndexLabel);
            this.upGroup.Controls.Add(this.luIndexLabel);
            this.upGroup.Controls.Add(this.huIndexLabel);
            this.upGroup.Controls.Add(this.upBracketMaterialLabel);
            this.upGroup.Controls.Add(this.upBracketMaterial);
            this.upGroup.Controls.Add(this.upWidthEdit);
            this.upGroup.Controls.Add(this.upWidthLabel);
            this.upGroup.Controls.Add(this.upTypeCombo);
            this.upGroup.Controls.Add(this.upHeightLabel);
            this.upGroup.Controls.Add(this.upTypeLabel);
            this.upGroup.Controls.Add(this.upHeightEdit);
            this.upGroup.Controls.Add(this.upFlangeLabel);
            this.upGroup.Controls.Add(this.upLengthLabel);
            this.upGroup.Controls.Add(this.upAngleLabel);
            this.upGroup.Controls.Add(this.upWebLabel);
            this.upGroup.Controls.Add(this.upLengthEdit);
            this.upGroup.Controls.Add(this.upFlangeEdit);
            this.upGroup.Controls.Add(this.upAngleEdit);
            this.upGroup.Controls.Add(this.upWebEdit);
            this.upGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.upGroup, "upGroup");
            this.upGroup.Name = "upGroup";
            this.upGroup.TabStop = false;
            // 
            // auIndexLabel
            // 
            this.auIndexLabel.IndexCoeff = 0.9;
            this.auIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.auIndexLabel, "auIndexLabel");
            this.auIndexLabel.Name = "auIndexLabel";
            // 
            // tfuIndexLabel
            // 
            this.tfuIndexLabel.IndexCoeff = 0.9;
            this.tfuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tfuIndexLabel, "tfuIndexLabel");
            this.tfuIndexLabel.Name = "tfuIndexLabel";
            // 
            // twuIndexLabel
            // 
            this.twuIndexLabel.IndexCoeff = 0.9;
            this.twuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.twuIndexLabel, "twuIndexLabel");
            this.twuIndexLabel.Name = "twuIndexLabel";
            // 
            // wuIndexLabel
            // 
            this.wuIndexLabel.IndexCoeff = 0.9;
            this.wuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.wuIndexLabel, "wuIndexLabel");
            this.wuIndexLabel.Name = "wuIndexLabel";
            // 
            // luIndexLabel
            // 
            this.luIndexLabel.IndexCoeff = 0.9;
            this.luIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.luIndexLabel, "luIndexLabel");
            this.luIndexLabel.Name = "luIndexLabel";
            // 
            // huIndexLabel
            // 
            this.huIndexLabel.IndexCoeff = 0.9;
            this.huIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.huIndexLabel, "huIndexLabel");
            this.huIndexLabel.Name = "huIndexLabel";
            // 
            // upBracketMaterialLabel
            // 
            resources.ApplyResources(this.upBracketMaterialLabel, "upBracketMaterialLabel");
            this.upBracketMaterialLabel.Name = "upBracketMaterialLabel";
            // 
            // upBracketMaterial
            // 
            this.upBracketMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.upBracketMaterial, "upBracketMaterial");
            this.upBracketMaterial.FormattingEnabled = true;
            this.upBracketMaterial.Name = "upBracketMaterial";
            // 
            // upWidthEdit
            // 
            this.upWidthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upWidthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upWidthEdit.Complex = false;
            this.upWidthEdit.ComplexSeparator = "\u00A0";
            this.upWidthEdit.ComplexSpaceSeparator = false;
            this.upWidthEdit.ComplexUnitOnEnd = false;
            this.upWidthEdit.CorrectValue = "";
            this.upWidthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upWidthEdit.Epsilon = 0D;
            this.upWidthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upWidthEdit, "upWidthEdit");
            this.upWidthEdit.MaxTokens = 0;
            this.upWidthEdit.MinTokens = 0;
            this.upWidthEdit.Name = "upWidthEdit";
            this.upWidthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upWidthEdit.OriginalTextOnEnter = true;
            this.upWidthEdit.RangeMax = 0D;
            this.upWidthEdit.RangeMin = 0D;
            this.upWidthEdit.RangeMinCheck = true;
            this.upWidthEdit.RememberCorrect = true;
            this.upWidthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upWidthEdit.RoundingIncrement = 0.01;
            this.upWidthEdit.Separator = ",";
            this.upWidthEdit.Tag = "UC_SectionDim";
            // 
            // upWidthLabel
            // 
            resources.ApplyResources(this.upWidthLabel, "upWidthLabel");
            this.upWidthLabel.Name = "upWidthLabel";
            // 
            // upTypeCombo
            // 
            this.upTypeCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.upTypeCombo.DropDownHeight = 240;
            this.upTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.upTypeCombo.DropDownWidth = 57;
            this.upTypeCombo.FormattingEnabled = true;
            resources.ApplyResources(this.upTypeCombo, "upTypeCombo");
            this.upTypeCombo.Name = "upTypeCombo";
            this.upTypeCombo.SelectedIndexChanged += new System.EventHandler(this.UpTypeChanged);
            // 
            // upHeightLabel
            // 
            resources.ApplyResources(this.upHeightLabel, "upHeightLabel");
            this.upHeightLabel.Name = "upHeightLabel";
            // 
            // upTypeLabel
            // 
            resources.ApplyResources(this.upTypeLabel, "upTypeLabel");
            this.upTypeLabel.Name = "upTypeLabel";
            // 
            // upHeightEdit
            // 
            this.upHeightEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upHeightEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upHeightEdit.Complex = false;
            this.upHeightEdit.ComplexSeparator = "\u00A0";
            this.upHeightEdit.ComplexSpaceSeparator = false;
            this.upHeightEdit.ComplexUnitOnEnd = false;
            this.upHeightEdit.CorrectValue = "";
            this.upHeightEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upHeightEdit.Epsilon = 0D;
            this.upHeightEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upHeightEdit, "upHeightEdit");
            this.upHeightEdit.MaxTokens = 0;
            this.upHeightEdit.MinTokens = 0;
            this.upHeightEdit.Name = "upHeightEdit";
            this.upHeightEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upHeightEdit.OriginalTextOnEnter = true;
            this.upHeightEdit.RangeMax = 0D;
            this.upHeightEdit.RangeMin = 0D;
            this.upHeightEdit.RangeMinCheck = true;
            this.upHeightEdit.RememberCorrect = true;
            this.upHeightEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upHeightEdit.RoundingIncrement = 0.01;
            this.upHeightEdit.Separator = ",";
            this.upHeightEdit.Tag = "UC_SectionDim";
            this.upHeightEdit.Leave += new System.EventHandler(this.UpperBracketHeightLeave);
            // 
            // upFlangeLabel
            // 
            resources.ApplyResources(this.upFlangeLabel, "upFlangeLabel");
            this.upFlangeLabel.Name = "upFlangeLabel";
            // 
            // upLengthLabel
            // 
            resources.ApplyResources(this.upLengthLabel, "upLengthLabel");
            this.upLengthLabel.Name = "upLengthLabel";
            // 
            // upAngleLabel
            // 
            resources.ApplyResources(this.upAngleLabel, "upAngleLabel");
            this.upAngleLabel.Name = "upAngleLabel";
            // 
            // upWebLabel
            // 
            resources.ApplyResources(this.upWebLabel, "upWebLabel");
            this.upWebLabel.Name = "upWebLabel";
            // 
            // upLengthEdit
            // 
            this.upLengthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upLengthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upLengthEdit.Complex = false;
            this.upLengthEdit.ComplexSeparator = "\u00A0";
            this.upLengthEdit.ComplexSpaceSeparator = false;
            this.upLengthEdit.ComplexUnitOnEnd = false;
            this.upLengthEdit.CorrectValue = "";
            this.upLengthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upLengthEdit.Epsilon = 0D;
            this.upLengthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upLengthEdit, "upLengthEdit");
            this.upLengthEdit.MaxTokens = 0;
            this.upLengthEdit.MinTokens = 0;
            this.upLengthEdit.Name = "upLengthEdit";
            this.upLengthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upLengthEdit.OriginalTextOnEnter = true;
            this.upLengthEdit.RangeMax = 0D;
            this.upLengthEdit.RangeMin = 0D;
            this.upLengthEdit.RangeMinCheck = true;
            this.upLengthEdit.RememberCorrect = true;
            this.upLengthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upLengthEdit.RoundingIncrement = 0.01;
            this.upLengthEdit.Separator = ",";
            this.upLengthEdit.Tag = "UC_SectionDim";
            this.upLengthEdit.Leave += new System.EventHandler(this.UpperBracketLengthLeave);
            // 
            // upFlangeEdit
            // 
            this.upFlangeEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upFlangeEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upFlangeEdit.Complex = false;
            this.upFlangeEdit.ComplexSeparator = "\u00A0";
            this.upFlangeEdit.ComplexSpaceSeparator = false;
            this.upFlangeEdit.ComplexUnitOnEnd = false;
            this.upFlangeEdit.CorrectValue = "";
            this.upFlangeEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upFlangeEdit.Epsilon = 0;
            this.upFlangeEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upFlangeEdit, "upFlangeEdit");
            this.upFlangeEdit.MaxTokens = 0;
            this.upFlangeEdit.MinTokens = 0;
            this.upFlangeEdit.Name = "upFlangeEdit";
            this.upFlangeEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upFlangeEdit.OriginalTextOnEnter = true;
            this.upFlangeEdit.RangeMax = 0;
            this.upFlangeEdit.RangeMin = 0;
            this.upFlangeEdit.RangeMinCheck = true;
            this.upFlangeEdit.RememberCorrect = true;
            this.upFlangeEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upFlangeEdit.RoundingIncrement = 0.01;
            this.upFlangeEdit.Separator = ",";
            this.upFlangeEdit.Tag = "UC_SectionDim";
            // 
            // upAngleEdit
            // 
            this.upAngleEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upAngleEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upAngleEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.upAngleEdit.Complex = false;
            this.upAngleEdit.ComplexSeparator = "\u00A0";
            this.upAngleEdit.ComplexSpaceSeparator = false;
            this.upAngleEdit.ComplexUnitOnEnd = false;
            this.upAngleEdit.CorrectValue = "";
            this.upAngleEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upAngleEdit.Epsilon = 0D;
            this.upAngleEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upAngleEdit, "upAngleEdit");
            this.upAngleEdit.MaxTokens = 0;
            this.upAngleEdit.MinTokens = 0;
            this.upAngleEdit.Name = "upAngleEdit";
            this.upAngleEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upAngleEdit.OriginalTextOnEnter = true;
            this.upAngleEdit.RangeMax = 0D;
            this.upAngleEdit.RangeMin = 0D;
            this.upAngleEdit.RangeMinCheck = true;
            this.upAngleEdit.RememberCorrect = true;
            this.upAngleEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upAngleEdit.RoundingIncrement = 0.01;
            this.upAngleEdit.Separator = ",";
            this.upAngleEdit.Tag = "UC_Angle";
            // 
            // upWebEdit
            // 
            this.upWebEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upWebEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upWebEdit.Complex = false;
            this.upWebEdit.ComplexSeparator = "\u00A0";
            this.upWebEdit.ComplexSpaceSeparator = false;
            this.upWebEdit.ComplexUnitOnEnd = false;
            this.upWebEdit.CorrectValue = "";
            this.upWebEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upWebEdit.Epsilon = 0D;
            this.upWebEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upWebEdit, "upWebEdit");
            this.upWebEdit.MaxTokens = 0;
            this.upWebEdit.MinTokens = 0;
            this.upWebEdit.Name = "upWebEdit";
            this.upWebEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upWebEdit.OriginalTextOnEnter = true;
            this.upWebEdit.RangeMax = 0D;
            this.upWebEdit.RangeMin = 0D;
            this.upWebEdit.RangeMinCheck = true;
            this.upWebEdit.RememberCorrect = true;
            this.upWebEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upWebEdit.RoundingIncrement = 0.01;
            this.upWebEdit.Separator = ",";
            this.upWebEdit.Tag = "UC_SectionDim";
            // 
            // upStiffPlateGroup
            // 
            this.upStiffPlateGroup.Controls.Add(this.tpuIndexLabel);
            this.upStiffPlateGroup.Controls.Add(this.wpuIndexLabel);
            this.upStiffPlateGroup.Controls.Add(this.lpuIndexLabel);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateMaterialLabel);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateMaterial);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateCheckBox);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateWidthEdit);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateWidthLabel);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateLengthEdit);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateLengthLabel);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateThickLabel);
            this.upStiffPlateGroup.Controls.Add(this.upStiffPlateThickEdit);
            this.upStiffPlateGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.upStiffPlateGroup, "upStiffPlateGroup");
            this.upStiffPlateGroup.Name = "upStiffPlateGroup";
            this.upStiffPlateGroup.TabStop = false;
            // 
            // tpuIndexLabel
            // 
            this.tpuIndexLabel.IndexCoeff = 0.9D;
            this.tpuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tpuIndexLabel, "tpuIndexLabel");
            this.tpuIndexLabel.Name = "tpuIndexLabel";
            // 
            // wpuIndexLabel
            // 
            this.wpuIndexLabel.IndexCoeff = 0.9D;
            this.wpuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.wpuIndexLabel, "wpuIndexLabel");
            this.wpuIndexLabel.Name = "wpuIndexLabel";
            // 
            // lpuIndexLabel
            // 
            this.lpuIndexLabel.IndexCoeff = 0.9D;
            this.lpuIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lpuIndexLabel, "lpuIndexLabel");
            this.lpuIndexLabel.Name = "lpuIndexLabel";
            // 
            // upStiffPlateMaterialLabel
            // 
            resources.ApplyResources(this.upStiffPlateMaterialLabel, "upStiffPlateMaterialLabel");
            this.upStiffPlateMaterialLabel.Name = "upStiffPlateMaterialLabel";
            // 
            // upStiffPlateMaterial
            // 
            this.upStiffPlateMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.upStiffPlateMaterial, "upStiffPlateMaterial");
            this.upStiffPlateMaterial.FormattingEnabled = true;
            this.upStiffPlateMaterial.Name = "upStiffPlateMaterial";
            // 
            // upStiffPlateCheckBox
            // 
            resources.ApplyResources(this.upStiffPlateCheckBox, "upStiffPlateCheckBox");
            this.upStiffPlateCheckBox.Name = "upStiffPlateCheckBox";
            this.upStiffPlateCheckBox.UseVisualStyleBackColor = true;
            this.upStiffPlateCheckBox.CheckedChanged += new System.EventHandler(this.UpStiffExistChanged);
            // 
            // upStiffPlateWidthEdit
            // 
            this.upStiffPlateWidthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upStiffPlateWidthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upStiffPlateWidthEdit.Complex = false;
            this.upStiffPlateWidthEdit.ComplexSeparator = "\u00A0";
            this.upStiffPlateWidthEdit.ComplexSpaceSeparator = false;
            this.upStiffPlateWidthEdit.ComplexUnitOnEnd = false;
            this.upStiffPlateWidthEdit.CorrectValue = "";
            this.upStiffPlateWidthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upStiffPlateWidthEdit.Epsilon = 0;
            this.upStiffPlateWidthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upStiffPlateWidthEdit, "upStiffPlateWidthEdit");
            this.upStiffPlateWidthEdit.MaxTokens = 0;
            this.upStiffPlateWidthEdit.MinTokens = 0;
            this.upStiffPlateWidthEdit.Name = "upStiffPlateWidthEdit";
            this.upStiffPlateWidthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upStiffPlateWidthEdit.OriginalTextOnEnter = true;
            this.upStiffPlateWidthEdit.RangeMax = 0;
            this.upStiffPlateWidthEdit.RangeMin = 0;
            this.upStiffPlateWidthEdit.RangeMinCheck = true;
            this.upStiffPlateWidthEdit.RememberCorrect = true;
            this.upStiffPlateWidthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upStiffPlateWidthEdit.RoundingIncrement = 0.01;
            this.upStiffPlateWidthEdit.Separator = ",";
            this.upStiffPlateWidthEdit.Tag = "UC_SectionDim";
            // 
            // upStiffPlateWidthLabel
            // 
            resources.ApplyResources(this.upStiffPlateWidthLabel, "upStiffPlateWidthLabel");
            this.upStiffPlateWidthLabel.Name = "upStiffPlateWidthLabel";
            // 
            // upStiffPlateLengthEdit
            // 
            this.upStiffPlateLengthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upStiffPlateLengthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upStiffPlateLengthEdit.Complex = false;
            this.upStiffPlateLengthEdit.ComplexSeparator = "\u00A0";
            this.upStiffPlateLengthEdit.ComplexSpaceSeparator = false;
            this.upStiffPlateLengthEdit.ComplexUnitOnEnd = false;
            this.upStiffPlateLengthEdit.CorrectValue = "";
            this.upStiffPlateLengthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upStiffPlateLengthEdit.Epsilon = 0;
            this.upStiffPlateLengthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upStiffPlateLengthEdit, "upStiffPlateLengthEdit");
            this.upStiffPlateLengthEdit.MaxTokens = 0;
            this.upStiffPlateLengthEdit.MinTokens = 0;
            this.upStiffPlateLengthEdit.Name = "upStiffPlateLengthEdit";
            this.upStiffPlateLengthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upStiffPlateLengthEdit.OriginalTextOnEnter = true;
            this.upStiffPlateLengthEdit.RangeMax = 0;
            this.upStiffPlateLengthEdit.RangeMin = 0;
            this.upStiffPlateLengthEdit.RangeMinCheck = true;
            this.upStiffPlateLengthEdit.RememberCorrect = true;
            this.upStiffPlateLengthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upStiffPlateLengthEdit.RoundingIncrement = 0.01;
            this.upStiffPlateLengthEdit.Separator = ",";
            this.upStiffPlateLengthEdit.Tag = "UC_SectionDim";
            // 
            // upStiffPlateLengthLabel
            // 
            resources.ApplyResources(this.upStiffPlateLengthLabel, "upStiffPlateLengthLabel");
            this.upStiffPlateLengthLabel.Name = "upStiffPlateLengthLabel";
            // 
            // upStiffPlateThickLabel
            // 
            resources.ApplyResources(this.upStiffPlateThickLabel, "upStiffPlateThickLabel");
            this.upStiffPlateThickLabel.Name = "upStiffPlateThickLabel";
            // 
            // upStiffPlateThickEdit
            // 
            this.upStiffPlateThickEdit.BackColor = System.Drawing.SystemColors.Window;
            this.upStiffPlateThickEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.upStiffPlateThickEdit.Complex = false;
            this.upStiffPlateThickEdit.ComplexSeparator = "\u00A0";
            this.upStiffPlateThickEdit.ComplexSpaceSeparator = false;
            this.upStiffPlateThickEdit.ComplexUnitOnEnd = false;
            this.upStiffPlateThickEdit.CorrectValue = "";
            this.upStiffPlateThickEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.upStiffPlateThickEdit.Epsilon = 0;
            this.upStiffPlateThickEdit.InvalidCharacters = "";
            resources.ApplyResources(this.upStiffPlateThickEdit, "upStiffPlateThickEdit");
            this.upStiffPlateThickEdit.MaxTokens = 0;
            this.upStiffPlateThickEdit.MinTokens = 0;
            this.upStiffPlateThickEdit.Name = "upStiffPlateThickEdit";
            this.upStiffPlateThickEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.upStiffPlateThickEdit.OriginalTextOnEnter = true;
            this.upStiffPlateThickEdit.RangeMax = 0;
            this.upStiffPlateThickEdit.RangeMin = 0;
            this.upStiffPlateThickEdit.RangeMinCheck = true;
            this.upStiffPlateThickEdit.RememberCorrect = true;
            this.upStiffPlateThickEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.upStiffPlateThickEdit.RoundingIncrement = 0.01;
            this.upStiffPlateThickEdit.Separator = ",";
            this.upStiffPlateThickEdit.Tag = "UC_SectionDim";
            this.upStiffPlateThickEdit.Leave += new System.EventHandler(this.UpperBracketStifPlateThickLeave);
            // 
            // upTypeImageList
            // 
            this.upTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.upTypeImageList, "upTypeImageList");
            this.upTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // downTypeImageList
            // 
            this.downTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.downTypeImageList, "downTypeImageList");
            this.downTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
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
            // downGroup
            // 
            this.downGroup.Controls.Add(this.adIndexLabel);
            this.downGroup.Controls.Add(this.tfdIndexLabel);
            this.downGroup.Controls.Add(this.twdIndexLabel);
            this.downGroup.Controls.Add(this.wdIndexLabel);
            this.downGroup.Controls.Add(this.ldIndexLabel);
            this.downGroup.Controls.Add(this.hdIndexLabel);
            this.downGroup.Controls.Add(this.downBracketMaterialLabel);
            this.downGroup.Controls.Add(this.downBracketMaterial);
            this.downGroup.Controls.Add(this.downWidthEdit);
            this.downGroup.Controls.Add(this.downWidthLabel);
            this.downGroup.Controls.Add(this.downTypeCombo);
            this.downGroup.Controls.Add(this.downHeightLabel);
            this.downGroup.Controls.Add(this.downTypeLabel);
            this.downGroup.Controls.Add(this.downHeightEdit);
            this.downGroup.Controls.Add(this.downFlangeLabel);
            this.downGroup.Controls.Add(this.downLengthLabel);
            this.downGroup.Controls.Add(this.downAngleLabel);
            this.downGroup.Controls.Add(this.downWebLabel);
            this.downGroup.Controls.Add(this.downLengthEdit);
            this.downGroup.Controls.Add(this.downFlangeEdit);
            this.downGroup.Controls.Add(this.downAngleEdit);
            this.downGroup.Controls.Add(this.downWebEdit);
            this.downGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.downGroup, "downGroup");
            this.downGroup.Name = "downGroup";
            this.downGroup.TabStop = false;
            // 
            // adIndexLabel
            // 
            this.adIndexLabel.IndexCoeff = 0.9;
            this.adIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.adIndexLabel, "adIndexLabel");
            this.adIndexLabel.Name = "adIndexLabel";
            // 
            // tfdIndexLabel
            // 
            this.tfdIndexLabel.IndexCoeff = 0.9;
            this.tfdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tfdIndexLabel, "tfdIndexLabel");
            this.tfdIndexLabel.Name = "tfdIndexLabel";
            // 
            // twdIndexLabel
            // 
            this.twdIndexLabel.IndexCoeff = 0.9;
            this.twdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.twdIndexLabel, "twdIndexLabel");
            this.twdIndexLabel.Name = "twdIndexLabel";
            // 
            // wdIndexLabel
            // 
            this.wdIndexLabel.IndexCoeff = 0.9;
            this.wdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.wdIndexLabel, "wdIndexLabel");
            this.wdIndexLabel.Name = "wdIndexLabel";
            // 
            // ldIndexLabel
            // 
            this.ldIndexLabel.IndexCoeff = 0.9;
            this.ldIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.ldIndexLabel, "ldIndexLabel");
            this.ldIndexLabel.Name = "ldIndexLabel";
            // 
            // hdIndexLabel
            // 
            this.hdIndexLabel.IndexCoeff = 0.9;
            this.hdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.hdIndexLabel, "hdIndexLabel");
            this.hdIndexLabel.Name = "hdIndexLabel";
            // 
            // downBracketMaterialLabel
            // 
            resources.ApplyResources(this.downBracketMaterialLabel, "downBracketMaterialLabel");
            this.downBracketMaterialLabel.Name = "downBracketMaterialLabel";
            // 
            // downBracketMaterial
            // 
            this.downBracketMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.downBracketMaterial, "downBracketMaterial");
            this.downBracketMaterial.FormattingEnabled = true;
            this.downBracketMaterial.Name = "downBracketMaterial";
            // 
            // downWidthEdit
            // 
            this.downWidthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downWidthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downWidthEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.downWidthEdit.Complex = false;
            this.downWidthEdit.ComplexSeparator = "\u00A0";
            this.downWidthEdit.ComplexSpaceSeparator = false;
            this.downWidthEdit.ComplexUnitOnEnd = false;
            this.downWidthEdit.CorrectValue = "";
            this.downWidthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downWidthEdit.Epsilon = 0D;
            this.downWidthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downWidthEdit, "downWidthEdit");
            this.downWidthEdit.MaxTokens = 0;
            this.downWidthEdit.MinTokens = 0;
            this.downWidthEdit.Name = "downWidthEdit";
            this.downWidthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downWidthEdit.OriginalTextOnEnter = true;
            this.downWidthEdit.RangeMax = 0D;
            this.downWidthEdit.RangeMin = 0D;
            this.downWidthEdit.RangeMinCheck = true;
            this.downWidthEdit.RememberCorrect = true;
            this.downWidthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downWidthEdit.RoundingIncrement = 0.01;
            this.downWidthEdit.Separator = ",";
            this.downWidthEdit.Tag = "UC_SectionDim";
            // 
            // downWidthLabel
            // 
            resources.ApplyResources(this.downWidthLabel, "downWidthLabel");
            this.downWidthLabel.Name = "downWidthLabel";
            // 
            // downTypeCombo
            // 
            this.downTypeCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.downTypeCombo.DropDownHeight = 240;
            this.downTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.downTypeCombo.DropDownWidth = 57;
            this.downTypeCombo.FormattingEnabled = true;
            resources.ApplyResources(this.downTypeCombo, "downTypeCombo");
            this.downTypeCombo.Name = "downTypeCombo";
            this.downTypeCombo.SelectedIndexChanged += new System.EventHandler(this.DownTypeChanged);
            // 
            // downHeightLabel
            // 
            resources.ApplyResources(this.downHeightLabel, "downHeightLabel");
            this.downHeightLabel.Name = "downHeightLabel";
            // 
            // downTypeLabel
            // 
            resources.ApplyResources(this.downTypeLabel, "downTypeLabel");
            this.downTypeLabel.Name = "downTypeLabel";
            // 
            // downHeightEdit
            // 
            this.downHeightEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downHeightEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downHeightEdit.Complex = false;
            this.downHeightEdit.ComplexSeparator = "\u00A0";
            this.downHeightEdit.ComplexSpaceSeparator = false;
            this.downHeightEdit.ComplexUnitOnEnd = false;
            this.downHeightEdit.CorrectValue = "";
            this.downHeightEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downHeightEdit.Epsilon = 0D;
            this.downHeightEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downHeightEdit, "downHeightEdit");
            this.downHeightEdit.MaxTokens = 0;
            this.downHeightEdit.MinTokens = 0;
            this.downHeightEdit.Name = "downHeightEdit";
            this.downHeightEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downHeightEdit.OriginalTextOnEnter = true;
            this.downHeightEdit.RangeMax = 0D;
            this.downHeightEdit.RangeMin = 0D;
            this.downHeightEdit.RangeMinCheck = true;
            this.downHeightEdit.RememberCorrect = true;
            this.downHeightEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downHeightEdit.RoundingIncrement = 0.01;
            this.downHeightEdit.Separator = ",";
            this.downHeightEdit.Tag = "UC_SectionDim";
            this.downHeightEdit.Leave += new System.EventHandler(this.DownBracketHeightLeave);
            // 
            // downFlangeLabel
            // 
            resources.ApplyResources(this.downFlangeLabel, "downFlangeLabel");
            this.downFlangeLabel.Name = "downFlangeLabel";
            // 
            // downLengthLabel
            // 
            resources.ApplyResources(this.downLengthLabel, "downLengthLabel");
            this.downLengthLabel.Name = "downLengthLabel";
            // 
            // downAngleLabel
            // 
            resources.ApplyResources(this.downAngleLabel, "downAngleLabel");
            this.downAngleLabel.Name = "downAngleLabel";
            // 
            // downWebLabel
            // 
            resources.ApplyResources(this.downWebLabel, "downWebLabel");
            this.downWebLabel.Name = "downWebLabel";
            // 
            // downLengthEdit
            // 
            this.downLengthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downLengthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downLengthEdit.Complex = false;
            this.downLengthEdit.ComplexSeparator = "\u00A0";
            this.downLengthEdit.ComplexSpaceSeparator = false;
            this.downLengthEdit.ComplexUnitOnEnd = false;
            this.downLengthEdit.CorrectValue = "";
            this.downLengthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downLengthEdit.Epsilon = 0D;
            this.downLengthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downLengthEdit, "downLengthEdit");
            this.downLengthEdit.MaxTokens = 0;
            this.downLengthEdit.MinTokens = 0;
            this.downLengthEdit.Name = "downLengthEdit";
            this.downLengthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downLengthEdit.OriginalTextOnEnter = true;
            this.downLengthEdit.RangeMax = 0D;
            this.downLengthEdit.RangeMin = 0D;
            this.downLengthEdit.RangeMinCheck = true;
            this.downLengthEdit.RememberCorrect = true;
            this.downLengthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downLengthEdit.RoundingIncrement = 0.01;
            this.downLengthEdit.Separator = ",";
            this.downLengthEdit.Tag = "UC_SectionDim";
            this.downLengthEdit.Leave += new System.EventHandler(this.DownBracketLengthLeave);
            // 
            // downFlangeEdit
            // 
            this.downFlangeEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downFlangeEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downFlangeEdit.Complex = false;
            this.downFlangeEdit.ComplexSeparator = "\u00A0";
            this.downFlangeEdit.ComplexSpaceSeparator = false;
            this.downFlangeEdit.ComplexUnitOnEnd = false;
            this.downFlangeEdit.CorrectValue = "";
            this.downFlangeEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downFlangeEdit.Epsilon = 0D;
            this.downFlangeEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downFlangeEdit, "downFlangeEdit");
            this.downFlangeEdit.MaxTokens = 0;
            this.downFlangeEdit.MinTokens = 0;
            this.downFlangeEdit.Name = "downFlangeEdit";
            this.downFlangeEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downFlangeEdit.OriginalTextOnEnter = true;
            this.downFlangeEdit.RangeMax = 0D;
            this.downFlangeEdit.RangeMin = 0D;
            this.downFlangeEdit.RangeMinCheck = true;
            this.downFlangeEdit.RememberCorrect = true;
            this.downFlangeEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downFlangeEdit.RoundingIncrement = 0.01;
            this.downFlangeEdit.Separator = ",";
            this.downFlangeEdit.Tag = "UC_SectionDim";
            // 
            // downAngleEdit
            // 
            this.downAngleEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downAngleEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downAngleEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.downAngleEdit.Complex = false;
            this.downAngleEdit.ComplexSeparator = "\u00A0";
            this.downAngleEdit.ComplexSpaceSeparator = false;
            this.downAngleEdit.ComplexUnitOnEnd = false;
            this.downAngleEdit.CorrectValue = "";
            this.downAngleEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downAngleEdit.Epsilon = 0D;
            this.downAngleEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downAngleEdit, "downAngleEdit");
            this.downAngleEdit.MaxTokens = 0;
            this.downAngleEdit.MinTokens = 0;
            this.downAngleEdit.Name = "downAngleEdit";
            this.downAngleEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downAngleEdit.OriginalTextOnEnter = true;
            this.downAngleEdit.RangeMax = 0D;
            this.downAngleEdit.RangeMin = 0D;
            this.downAngleEdit.RangeMinCheck = true;
            this.downAngleEdit.RememberCorrect = true;
            this.downAngleEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downAngleEdit.RoundingIncrement = 0.01;
            this.downAngleEdit.Separator = ",";
            this.downAngleEdit.Tag = "UC_Angle";
            // 
            // downWebEdit
            // 
            this.downWebEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downWebEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downWebEdit.Complex = false;
            this.downWebEdit.ComplexSeparator = "\u00A0";
            this.downWebEdit.ComplexSpaceSeparator = false;
            this.downWebEdit.ComplexUnitOnEnd = false;
            this.downWebEdit.CorrectValue = "";
            this.downWebEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downWebEdit.Epsilon = 0D;
            this.downWebEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downWebEdit, "downWebEdit");
            this.downWebEdit.MaxTokens = 0;
            this.downWebEdit.MinTokens = 0;
            this.downWebEdit.Name = "downWebEdit";
            this.downWebEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downWebEdit.OriginalTextOnEnter = true;
            this.downWebEdit.RangeMax = 0D;
            this.downWebEdit.RangeMin = 0D;
            this.downWebEdit.RangeMinCheck = true;
            this.downWebEdit.RememberCorrect = true;
            this.downWebEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downWebEdit.RoundingIncrement = 0.01;
            this.downWebEdit.Separator = ",";
            this.downWebEdit.Tag = "UC_SectionDim";
            // 
            // downStiffPlateGroup
            // 
            this.downStiffPlateGroup.Controls.Add(this.tpdIndexLabel);
            this.downStiffPlateGroup.Controls.Add(this.wpdIndexLabel);
            this.downStiffPlateGroup.Controls.Add(this.lpdIndexLabel);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateMaterialLabel);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateMaterial);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateCheckBox);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateWidthEdit);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateWidthLabel);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateLengthEdit);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateLengthLabel);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateThickLabel);
            this.downStiffPlateGroup.Controls.Add(this.downStiffPlateThickEdit);
            this.downStiffPlateGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.downStiffPlateGroup, "downStiffPlateGroup");
            this.downStiffPlateGroup.Name = "downStiffPlateGroup";
            this.downStiffPlateGroup.TabStop = false;
            // 
            // tpdIndexLabel
            // 
            this.tpdIndexLabel.IndexCoeff = 0.9;
            this.tpdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tpdIndexLabel, "tpdIndexLabel");
            this.tpdIndexLabel.Name = "tpdIndexLabel";
            // 
            // wpdIndexLabel
            // 
            this.wpdIndexLabel.IndexCoeff = 0.9;
            this.wpdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.wpdIndexLabel, "wpdIndexLabel");
            this.wpdIndexLabel.Name = "wpdIndexLabel";
            // 
            // lpdIndexLabel
            // 
            this.lpdIndexLabel.IndexCoeff = 0.9;
            this.lpdIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lpdIndexLabel, "lpdIndexLabel");
            this.lpdIndexLabel.Name = "lpdIndexLabel";
            // 
            // downStiffPlateMaterialLabel
            // 
            resources.ApplyResources(this.downStiffPlateMaterialLabel, "downStiffPlateMaterialLabel");
            this.downStiffPlateMaterialLabel.Name = "downStiffPlateMaterialLabel";
            // 
            // downStiffPlateMaterial
            // 
            this.downStiffPlateMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.downStiffPlateMaterial, "downStiffPlateMaterial");
            this.downStiffPlateMaterial.FormattingEnabled = true;
            this.downStiffPlateMaterial.Name = "downStiffPlateMaterial";
            // 
            // downStiffPlateCheckBox
            // 
            resources.ApplyResources(this.downStiffPlateCheckBox, "downStiffPlateCheckBox");
            this.downStiffPlateCheckBox.Name = "downStiffPlateCheckBox";
            this.downStiffPlateCheckBox.UseVisualStyleBackColor = true;
            this.downStiffPlateCheckBox.CheckedChanged += new System.EventHandler(this.DownStiffExistChanged);
            // 
            // downStiffPlateWidthEdit
            // 
            this.downStiffPlateWidthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downStiffPlateWidthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downStiffPlateWidthEdit.Complex = false;
            this.downStiffPlateWidthEdit.ComplexSeparator = "\u00A0";
            this.downStiffPlateWidthEdit.ComplexSpaceSeparator = false;
            this.downStiffPlateWidthEdit.ComplexUnitOnEnd = false;
            this.downStiffPlateWidthEdit.CorrectValue = "";
            this.downStiffPlateWidthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downStiffPlateWidthEdit.Epsilon = 0;
            this.downStiffPlateWidthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downStiffPlateWidthEdit, "downStiffPlateWidthEdit");
            this.downStiffPlateWidthEdit.MaxTokens = 0;
            this.downStiffPlateWidthEdit.MinTokens = 0;
            this.downStiffPlateWidthEdit.Name = "downStiffPlateWidthEdit";
            this.downStiffPlateWidthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downStiffPlateWidthEdit.OriginalTextOnEnter = true;
            this.downStiffPlateWidthEdit.RangeMax = 0;
            this.downStiffPlateWidthEdit.RangeMin = 0;
            this.downStiffPlateWidthEdit.RangeMinCheck = true;
            this.downStiffPlateWidthEdit.RememberCorrect = true;
            this.downStiffPlateWidthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downStiffPlateWidthEdit.RoundingIncrement = 0.01;
            this.downStiffPlateWidthEdit.Separator = ",";
            this.downStiffPlateWidthEdit.Tag = "UC_SectionDim";
            // 
            // downStiffPlateWidthLabel
            // 
            resources.ApplyResources(this.downStiffPlateWidthLabel, "downStiffPlateWidthLabel");
            this.downStiffPlateWidthLabel.Name = "downStiffPlateWidthLabel";
            // 
            // downStiffPlateLengthEdit
            // 
            this.downStiffPlateLengthEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downStiffPlateLengthEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downStiffPlateLengthEdit.Complex = false;
            this.downStiffPlateLengthEdit.ComplexSeparator = "\u00A0";
            this.downStiffPlateLengthEdit.ComplexSpaceSeparator = false;
            this.downStiffPlateLengthEdit.ComplexUnitOnEnd = false;
            this.downStiffPlateLengthEdit.CorrectValue = "";
            this.downStiffPlateLengthEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downStiffPlateLengthEdit.Epsilon = 0;
            this.downStiffPlateLengthEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downStiffPlateLengthEdit, "downStiffPlateLengthEdit");
            this.downStiffPlateLengthEdit.MaxTokens = 0;
            this.downStiffPlateLengthEdit.MinTokens = 0;
            this.downStiffPlateLengthEdit.Name = "downStiffPlateLengthEdit";
            this.downStiffPlateLengthEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downStiffPlateLengthEdit.OriginalTextOnEnter = true;
            this.downStiffPlateLengthEdit.RangeMax = 0;
            this.downStiffPlateLengthEdit.RangeMin = 0;
            this.downStiffPlateLengthEdit.RangeMinCheck = true;
            this.downStiffPlateLengthEdit.RememberCorrect = true;
            this.downStiffPlateLengthEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downStiffPlateLengthEdit.RoundingIncrement = 0.01;
            this.downStiffPlateLengthEdit.Separator = ",";
            this.downStiffPlateLengthEdit.Tag = "UC_SectionDim";
            // 
            // downStiffPlateLengthLabel
            // 
            resources.ApplyResources(this.downStiffPlateLengthLabel, "downStiffPlateLengthLabel");
            this.downStiffPlateLengthLabel.Name = "downStiffPlateLengthLabel";
            // 
            // downStiffPlateThickLabel
            // 
            resources.ApplyResources(this.downStiffPlateThickLabel, "downStiffPlateThickLabel");
            this.downStiffPlateThickLabel.Name = "downStiffPlateThickLabel";
            // 
            // downStiffPlateThickEdit
            // 
            this.downStiffPlateThickEdit.BackColor = System.Drawing.SystemColors.Window;
            this.downStiffPlateThickEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.downStiffPlateThickEdit.Complex = false;
            this.downStiffPlateThickEdit.ComplexSeparator = "\u00A0";
            this.downStiffPlateThickEdit.ComplexSpaceSeparator = false;
            this.downStiffPlateThickEdit.ComplexUnitOnEnd = false;
            this.downStiffPlateThickEdit.CorrectValue = "";
            this.downStiffPlateThickEdit.DataType = ((Autodesk.REX.Controls.Common.EControlType)(0));
            this.downStiffPlateThickEdit.Epsilon = 0;
            this.downStiffPlateThickEdit.InvalidCharacters = "";
            resources.ApplyResources(this.downStiffPlateThickEdit, "downStiffPlateThickEdit");
            this.downStiffPlateThickEdit.MaxTokens = 0;
            this.downStiffPlateThickEdit.MinTokens = 0;
            this.downStiffPlateThickEdit.Name = "downStiffPlateThickEdit";
            this.downStiffPlateThickEdit.OnDisableAction = ((Autodesk.REX.Controls.Common.EOnDisable)(0));
            this.downStiffPlateThickEdit.OriginalTextOnEnter = true;
            this.downStiffPlateThickEdit.RangeMax = 0;
            this.downStiffPlateThickEdit.RangeMin = 0;
            this.downStiffPlateThickEdit.RangeMinCheck = true;
            this.downStiffPlateThickEdit.RememberCorrect = true;
            this.downStiffPlateThickEdit.RoundingFractional = ((Autodesk.REX.Controls.Common.EFractialRound)(0));
            this.downStiffPlateThickEdit.RoundingIncrement = 0.01;
            this.downStiffPlateThickEdit.Separator = ",";
            this.downStiffPlateThickEdit.Tag = "UC_SectionDim";
            this.downStiffPlateThickEdit.Leave += new System.EventHandler(this.DownBracketStifPlateThickLeave);
            // 
            // BracketsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.downGroup);
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.upGroup);
            this.Controls.Add(this.downStiffPlateGroup);
            this.Controls.Add(this.upStiffPlateGroup);
            this.Name = "UserControlBrackets";
            this.VisibleChanged += new System.EventHandler(this.BracketsControl_VisibleChanged);
            this.upGroup.ResumeLayout(false);
            this.upGroup.PerformLayout();
            this.upStiffPlateGroup.ResumeLayout(false);
            this.upStiffPlateGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.downGroup.ResumeLayout(false);
            this.downGroup.PerformLayout();
            this.downStiffPlateGroup.ResumeLayout(false);
            this.downStiffPlateGroup.PerformLayout();
            this.ResumeLayout(false);

        }
        private System.Windows.Forms.GroupBox upGroup;
        private System.Windows.Forms.Label upHeightLabel;
        private ImageComboBox upTypeCombo;
        private System.Windows.Forms.Label upTypeLabel;
        private REXEditBox upHeightEdit;
        private System.Windows.Forms.ImageList upTypeImageList;
        private System.Windows.Forms.ImageList downTypeImageList;
        private System.Windows.Forms.GroupBox upStiffPlateGroup;
        private REXEditBox upStiffPlateWidthEdit;
        private System.Windows.Forms.Label upStiffPlateWidthLabel;
        private REXEditBox upStiffPlateLengthEdit;
        private System.Windows.Forms.Label upStiffPlateLengthLabel;
        private System.Windows.Forms.Label upStiffPlateThickLabel;
        private REXEditBox upStiffPlateThickEdit;
        private REXPictureBox pictureBox;
        private System.Windows.Forms.GroupBox downGroup;
        private System.Windows.Forms.Label downHeightLabel;
        private ImageComboBox downTypeCombo;
        private System.Windows.Forms.Label downTypeLabel;
        private REXEditBox downHeightEdit;
        #region " Vom Designer verwaltete Felder "
        private System.ComponentModel.IContainer components;
        #endregion

        #endregion

        private System.Windows.Forms.Label upStiffPlateMaterialLabel;
        private System.Windows.Forms.ComboBox upStiffPlateMaterial;
        private System.Windows.Forms.CheckBox upStiffPlateCheckBox;
        private System.Windows.Forms.Label upWebLabel;
        private REXEditBox upWebEdit;
        private System.Windows.Forms.ComboBox upBracketMaterial;
        private REXEditBox upWidthEdit;
        private System.Windows.Forms.Label upWidthLabel;
        private System.Windows.Forms.Label upBracketMaterialLabel;
        private System.Windows.Forms.Label upFlangeLabel;
        private REXEditBox upAngleEdit;
        private System.Windows.Forms.Label upAngleLabel;
        private REXEditBox upFlangeEdit;
        private REXEditBox upLengthEdit;
        private System.Windows.Forms.Label upLengthLabel;
        private System.Windows.Forms.GroupBox downStiffPlateGroup;
        private System.Windows.Forms.Label downStiffPlateMaterialLabel;
        private System.Windows.Forms.ComboBox downStiffPlateMaterial;
        private System.Windows.Forms.CheckBox downStiffPlateCheckBox;
        private System.Windows.Forms.Label downWebLabel;
        private REXEditBox downWebEdit;
        private System.Windows.Forms.ComboBox downBracketMaterial;
        private REXEditBox downWidthEdit;
        private System.Windows.Forms.Label downWidthLabel;
        private System.Windows.Forms.Label downBracketMaterialLabel;
        private System.Windows.Forms.Label downFlangeLabel;
        private REXEditBox downAngleEdit;
        private System.Windows.Forms.Label downAngleLabel;
        private REXEditBox downFlangeEdit;
        private REXEditBox downLengthEdit;
        private System.Windows.Forms.Label downLengthLabel;
        private REXEditBox downStiffPlateWidthEdit;
        private System.Windows.Forms.Label downStiffPlateWidthLabel;
        private REXEditBox downStiffPlateLengthEdit;
        private System.Windows.Forms.Label downStiffPlateLengthLabel;
        private System.Windows.Forms.Label downStiffPlateThickLabel;
        private REXEditBox downStiffPlateThickEdit;
        private REX.Common.Engine.Controls.REXIndexLabel auIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tfuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel twuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel wuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel luIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel huIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel adIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tfdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel twdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel wdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel ldIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel hdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tpuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel wpuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel lpuIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tpdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel wpdIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel lpdIndexLabel;
    }
}
