/*
 * Provides an editing panel for a connection's front plate and its optional upper and lower column
 * plates, keeping the edit boxes, combos and checkboxes in step with the shared ThisData model
 * through the DFM unit manager. SetDialog_Common pushes model values into the controls and then
 * refreshes the preview image, enable states, group visibility and material combos. SetData_Common
 * reads the controls back into the model. The front plate height is kept equal to GetTotalHeight()
 * + posUp + posDown: each Leave handler recomputes the dependent value and the lower bound of the
 * other position box. Ticking a column plate checkbox marks that plate as existing, swaps the
 * preview image and fills any unset dimension with a default taken from the front plate, the bolts
 * and the beam.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using REX.Common.Steel.Connections;
using static REX.DSteelConnB2CEP.Data;
using REX.DSteelConnB2CEP.Properties;
using FormControls;
using LayoutSupport;
using ExtensionControls;

namespace ConnectionPlates
{
	/// <summary>
	/// Hosts three parameter groups (front plate, upper column plate, lower column plate) and a
	/// preview picture. All lengths are exchanged with the model in DFM base units.
	/// </summary>
	internal class PlatesControl : ExtensionControlBase
	{
		/// <summary>
		/// InitializeComponent runs first, so every control field is assigned before the base
		/// initialisation runs.
		/// </summary>
		public PlatesControl(REXExtension Ext)
			: base(Ext)
		{
			this.InitializeComponent();
			base.InitializeControl();
		}

		/// <summary>
		/// Disposes the designer container only on an explicit dispose, then lets the base class
		/// release everything else.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the three groups and the picture box, applying their texts and layout from the
		/// resource file. Every REXEditBox is set to a UnitLength data type with a 0.01 rounding
		/// increment and the "UC_SectionDim" tag. Leave handlers are attached only to the front
		/// height box and the two front position boxes, and CheckedChanged handlers only to the
		/// three checkboxes. VisibleChanged and Enter share PlatesControl_Activated.
		/// </summary>
		private void InitializeComponent()
		{
			global::System.ComponentModel.ComponentResourceManager componentResourceManager = new global::System.ComponentModel.ComponentResourceManager(typeof(global::ConnectionPlates.PlatesControl));
			this.frontPlateParamsGroup = new global::System.Windows.Forms.GroupBox();
			this.epdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.epuIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.tpIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.bpIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.hbIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.heightUpdateCheck = new global::System.Windows.Forms.CheckBox();
			this.frontPlateWidthEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.frontPlateWidthLabel = new global::System.Windows.Forms.Label();
			this.mainMaterLabel = new global::System.Windows.Forms.Label();
			this.frontPlateMaterCombo = new global::System.Windows.Forms.ComboBox();
			this.plateUpPositionEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.plateDownPositionEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.frontPlateThickEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.frontPlateThickLabel = new global::System.Windows.Forms.Label();
			this.frontPlateHeightEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.frontPlateHeightLabel = new global::System.Windows.Forms.Label();
			this.colUpBracketParamsGroup = new global::System.Windows.Forms.GroupBox();
			this.ebuIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.tbuIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.bbuIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.hbuIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.upLackCheck = new global::System.Windows.Forms.CheckBox();
			this.upMaterLabel = new global::System.Windows.Forms.Label();
			this.upBracketPositionLabel = new global::System.Windows.Forms.Label();
			this.upBracketMaterCombo = new global::System.Windows.Forms.ComboBox();
			this.upBracketPositionEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.upBracketWidthEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.upBracketWidthLabel = new global::System.Windows.Forms.Label();
			this.upBracketThickEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.upBracketHeightEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.upBracketThickLabel = new global::System.Windows.Forms.Label();
			this.upBracketHeightLabel = new global::System.Windows.Forms.Label();
			this.colDownBracketParamsGroup = new global::System.Windows.Forms.GroupBox();
			this.ebdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.tbdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.bbdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.hbdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.downLackCheck = new global::System.Windows.Forms.CheckBox();
			this.downMaterLabel = new global::System.Windows.Forms.Label();
			this.downBracketMaterCombo = new global::System.Windows.Forms.ComboBox();
			this.downBracketPositionLabel = new global::System.Windows.Forms.Label();
			this.downBracketPositionEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.downBracketWidthEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.downBracketWidthLabel = new global::System.Windows.Forms.Label();
			this.downBracketThickEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.downBracketHeightEdit = new global::Autodesk.REX.Controls.REXEditBox();
			this.downBracketThickLabel = new global::System.Windows.Forms.Label();
			this.downBracketHeightLabel = new global::System.Windows.Forms.Label();
			this.pictureBox = new global::Autodesk.REX.Controls.REXPictureBox();
			this.frontPlateParamsGroup.SuspendLayout();
			this.colUpBracketParamsGroup.SuspendLayout();
			this.colDownBracketParamsGroup.SuspendLayout();
			((global::System.ComponentModel.ISupportInitialize)this.pictureBox).BeginInit();
			base.SuspendLayout();
			this.frontPlateParamsGroup.Controls.Add(this.epdIndexLabel);
			this.frontPlateParamsGroup.Controls.Add(this.epuIndexLabel);
			this.frontPlateParamsGroup.Controls.Add(this.tpIndexLabel);
			this.frontPlateParamsGroup.Controls.Add(this.bpIndexLabel);
			this.frontPlateParamsGroup.Controls.Add(this.hbIndexLabel);
			this.frontPlateParamsGroup.Controls.Add(this.heightUpdateCheck);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateWidthEdit);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateWidthLabel);
			this.frontPlateParamsGroup.Controls.Add(this.mainMaterLabel);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateMaterCombo);
			this.frontPlateParamsGroup.Controls.Add(this.plateUpPositionEdit);
			this.frontPlateParamsGroup.Controls.Add(this.plateDownPositionEdit);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateThickEdit);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateThickLabel);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateHeightEdit);
			this.frontPlateParamsGroup.Controls.Add(this.frontPlateHeightLabel);
			this.frontPlateParamsGroup.ForeColor = global::System.Drawing.SystemColors.ControlText;
			componentResourceManager.ApplyResources(this.frontPlateParamsGroup, "frontPlateParamsGroup");
			this.frontPlateParamsGroup.Name = "frontPlateParamsGroup";
			this.frontPlateParamsGroup.TabStop = false;
			this.epdIndexLabel.IndexCoeff = 0.9;
			this.epdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.epdIndexLabel, "epdIndexLabel");
			this.epdIndexLabel.Name = "epdIndexLabel";
			this.epuIndexLabel.IndexCoeff = 0.9;
			this.epuIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.epuIndexLabel, "epuIndexLabel");
			this.epuIndexLabel.Name = "epuIndexLabel";
			this.tpIndexLabel.IndexCoeff = 0.9;
			this.tpIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.tpIndexLabel, "tpIndexLabel");
			this.tpIndexLabel.Name = "tpIndexLabel";
			this.bpIndexLabel.IndexCoeff = 0.9;
			this.bpIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.bpIndexLabel, "bpIndexLabel");
			this.bpIndexLabel.Name = "bpIndexLabel";
			this.hbIndexLabel.IndexCoeff = 0.9;
			this.hbIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.hbIndexLabel, "hbIndexLabel");
			this.hbIndexLabel.Name = "hbIndexLabel";
			componentResourceManager.ApplyResources(this.heightUpdateCheck, "heightUpdateCheck");
			this.heightUpdateCheck.Name = "heightUpdateCheck";
			this.heightUpdateCheck.UseVisualStyleBackColor = true;
			this.heightUpdateCheck.CheckedChanged += new global::System.EventHandler(this.heightUpdateCheck_CheckedChanged);
			this.frontPlateWidthEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.frontPlateWidthEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.frontPlateWidthEdit.Complex = false;
			this.frontPlateWidthEdit.ComplexSeparator = "\u00A0";
			this.frontPlateWidthEdit.ComplexSpaceSeparator = false;
			this.frontPlateWidthEdit.ComplexUnitOnEnd = false;
			this.frontPlateWidthEdit.CorrectValue = "";
			this.frontPlateWidthEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.frontPlateWidthEdit.Epsilon = 0.0;
			this.frontPlateWidthEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.frontPlateWidthEdit, "frontPlateWidthEdit");
			this.frontPlateWidthEdit.MaxTokens = 0;
			this.frontPlateWidthEdit.MinTokens = 0;
			this.frontPlateWidthEdit.Name = "frontPlateWidthEdit";
			this.frontPlateWidthEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.frontPlateWidthEdit.OriginalTextOnEnter = true;
			this.frontPlateWidthEdit.RangeMax = 0.0;
			this.frontPlateWidthEdit.RangeMin = 0.0;
			this.frontPlateWidthEdit.RememberCorrect = true;
			this.frontPlateWidthEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.frontPlateWidthEdit.RoundingIncrement = 0.01;
			this.frontPlateWidthEdit.Separator = ",";
			this.frontPlateWidthEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.frontPlateWidthLabel, "frontPlateWidthLabel");
			this.frontPlateWidthLabel.Name = "frontPlateWidthLabel";
			componentResourceManager.ApplyResources(this.mainMaterLabel, "mainMaterLabel");
			this.mainMaterLabel.Name = "mainMaterLabel";
			this.frontPlateMaterCombo.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			componentResourceManager.ApplyResources(this.frontPlateMaterCombo, "frontPlateMaterCombo");
			this.frontPlateMaterCombo.FormattingEnabled = true;
			this.frontPlateMaterCombo.Name = "frontPlateMaterCombo";
			this.plateUpPositionEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.plateUpPositionEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.plateUpPositionEdit.Complex = false;
			this.plateUpPositionEdit.ComplexSeparator = "\u00A0";
			this.plateUpPositionEdit.ComplexSpaceSeparator = false;
			this.plateUpPositionEdit.ComplexUnitOnEnd = false;
			this.plateUpPositionEdit.CorrectValue = "";
			this.plateUpPositionEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.plateUpPositionEdit.Epsilon = 0.0;
			this.plateUpPositionEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.plateUpPositionEdit, "plateUpPositionEdit");
			this.plateUpPositionEdit.MaxTokens = 0;
			this.plateUpPositionEdit.MinTokens = 0;
			this.plateUpPositionEdit.Name = "plateUpPositionEdit";
			this.plateUpPositionEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.plateUpPositionEdit.OriginalTextOnEnter = true;
			this.plateUpPositionEdit.RangeMax = 0.0;
			this.plateUpPositionEdit.RangeMin = 0.0;
			this.plateUpPositionEdit.RememberCorrect = true;
			this.plateUpPositionEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.plateUpPositionEdit.RoundingIncrement = 0.01;
			this.plateUpPositionEdit.Separator = ",";
			this.plateUpPositionEdit.Tag = "UC_SectionDim";
			this.plateUpPositionEdit.Leave += new global::System.EventHandler(this.plateUpPositionEdit_Leave);
			this.plateDownPositionEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.plateDownPositionEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.plateDownPositionEdit.Complex = false;
			this.plateDownPositionEdit.ComplexSeparator = "\u00A0";
			this.plateDownPositionEdit.ComplexSpaceSeparator = false;
			this.plateDownPositionEdit.ComplexUnitOnEnd = false;
			this.plateDownPositionEdit.CorrectValue = "";
			this.plateDownPositionEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.plateDownPositionEdit.Epsilon = 0.0;
			this.plateDownPositionEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.plateDownPositionEdit, "plateDownPositionEdit");
			this.plateDownPositionEdit.MaxTokens = 0;
			this.plateDownPositionEdit.MinTokens = 0;
			this.plateDownPositionEdit.Name = "plateDownPositionEdit";
			this.plateDownPositionEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.plateDownPositionEdit.OriginalTextOnEnter = true;
			this.plateDownPositionEdit.RangeMax = 0.0;
			this.plateDownPositionEdit.RangeMin = 0.0;
			this.plateDownPositionEdit.RememberCorrect = true;
			this.plateDownPositionEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.plateDownPositionEdit.RoundingIncrement = 0.01;
			this.plateDownPositionEdit.Separator = ",";
			this.plateDownPositionEdit.Tag = "UC_SectionDim";
			this.plateDownPositionEdit.Leave += new global::System.EventHandler(this.plateDownPositionEdit_Leave);
			this.frontPlateThickEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.frontPlateThickEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.frontPlateThickEdit.Complex = false;
			this.frontPlateThickEdit.ComplexSeparator = "\u00A0";
			this.frontPlateThickEdit.ComplexSpaceSeparator = false;
			this.frontPlateThickEdit.ComplexUnitOnEnd = false;
			this.frontPlateThickEdit.CorrectValue = "";
			this.frontPlateThickEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.frontPlateThickEdit.Epsilon = 0.0;
			this.frontPlateThickEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.frontPlateThickEdit, "frontPlateThickEdit");
			this.frontPlateThickEdit.MaxTokens = 0;
			this.frontPlateThickEdit.MinTokens = 0;
			this.frontPlateThickEdit.Name = "frontPlateThickEdit";
			this.frontPlateThickEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.frontPlateThickEdit.OriginalTextOnEnter = true;
			this.frontPlateThickEdit.RangeMax = 0.0;
			this.frontPlateThickEdit.RangeMin = 0.0;
			this.frontPlateThickEdit.RememberCorrect = true;
			this.frontPlateThickEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.frontPlateThickEdit.RoundingIncrement = 0.01;
			this.frontPlateThickEdit.Separator = ",";
			this.frontPlateThickEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.frontPlateThickLabel, "frontPlateThickLabel");
			this.frontPlateThickLabel.Name = "frontPlateThickLabel";
			this.frontPlateHeightEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.frontPlateHeightEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.frontPlateHeightEdit.Complex = false;
			this.frontPlateHeightEdit.ComplexSeparator = "\u00A0";
			this.frontPlateHeightEdit.ComplexSpaceSeparator = false;
			this.frontPlateHeightEdit.ComplexUnitOnEnd = false;
			this.frontPlateHeightEdit.CorrectValue = "";
			this.frontPlateHeightEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.frontPlateHeightEdit.Epsilon = 0.0;
			this.frontPlateHeightEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.frontPlateHeightEdit, "frontPlateHeightEdit");
			this.frontPlateHeightEdit.MaxTokens = 0;
			this.frontPlateHeightEdit.MinTokens = 0;
			this.frontPlateHeightEdit.Name = "frontPlateHeightEdit";
			this.frontPlateHeightEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.frontPlateHeightEdit.OriginalTextOnEnter = true;
			this.frontPlateHeightEdit.RangeMax = 0.0;
			this.frontPlateHeightEdit.RangeMin = 0.0;
			this.frontPlateHeightEdit.RememberCorrect = true;
			this.frontPlateHeightEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.frontPlateHeightEdit.RoundingIncrement = 0.01;
			this.frontPlateHeightEdit.Separator = ",";
			this.frontPlateHeightEdit.Tag = "UC_SectionDim";
			this.frontPlateHeightEdit.Leave += new global::System.EventHandler(this.frontPlateHeightEdit_Leave);
			componentResourceManager.ApplyResources(this.frontPlateHeightLabel, "frontPlateHeightLabel");
			this.frontPlateHeightLabel.Name = "frontPlateHeightLabel";
			this.colUpBracketParamsGroup.Controls.Add(this.ebuIndexLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.tbuIndexLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.bbuIndexLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.hbuIndexLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.upLackCheck);
			this.colUpBracketParamsGroup.Controls.Add(this.upMaterLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketPositionLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketMaterCombo);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketPositionEdit);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketWidthEdit);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketWidthLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketThickEdit);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketHeightEdit);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketThickLabel);
			this.colUpBracketParamsGroup.Controls.Add(this.upBracketHeightLabel);
			componentResourceManager.ApplyResources(this.colUpBracketParamsGroup, "colUpBracketParamsGroup");
			this.colUpBracketParamsGroup.Name = "colUpBracketParamsGroup";
			this.colUpBracketParamsGroup.TabStop = false;
			this.ebuIndexLabel.IndexCoeff = 0.9;
			this.ebuIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.ebuIndexLabel, "ebuIndexLabel");
			this.ebuIndexLabel.Name = "ebuIndexLabel";
			this.tbuIndexLabel.IndexCoeff = 0.9;
			this.tbuIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.tbuIndexLabel, "tbuIndexLabel");
			this.tbuIndexLabel.Name = "tbuIndexLabel";
			this.bbuIndexLabel.IndexCoeff = 0.9;
			this.bbuIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.bbuIndexLabel, "bbuIndexLabel");
			this.bbuIndexLabel.Name = "bbuIndexLabel";
			this.hbuIndexLabel.IndexCoeff = 0.9;
			this.hbuIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.hbuIndexLabel, "hbuIndexLabel");
			this.hbuIndexLabel.Name = "hbuIndexLabel";
			componentResourceManager.ApplyResources(this.upLackCheck, "upLackCheck");
			this.upLackCheck.Name = "upLackCheck";
			this.upLackCheck.UseVisualStyleBackColor = true;
			this.upLackCheck.CheckedChanged += new global::System.EventHandler(this.upLackCheck_CheckedChanged);
			componentResourceManager.ApplyResources(this.upMaterLabel, "upMaterLabel");
			this.upMaterLabel.Name = "upMaterLabel";
			componentResourceManager.ApplyResources(this.upBracketPositionLabel, "upBracketPositionLabel");
			this.upBracketPositionLabel.Name = "upBracketPositionLabel";
			this.upBracketMaterCombo.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			componentResourceManager.ApplyResources(this.upBracketMaterCombo, "upBracketMaterCombo");
			this.upBracketMaterCombo.FormattingEnabled = true;
			this.upBracketMaterCombo.Name = "upBracketMaterCombo";
			this.upBracketPositionEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.upBracketPositionEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.upBracketPositionEdit.Complex = false;
			this.upBracketPositionEdit.ComplexSeparator = "\u00A0";
			this.upBracketPositionEdit.ComplexSpaceSeparator = false;
			this.upBracketPositionEdit.ComplexUnitOnEnd = false;
			this.upBracketPositionEdit.CorrectValue = "";
			this.upBracketPositionEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.upBracketPositionEdit.Epsilon = 0.0;
			this.upBracketPositionEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.upBracketPositionEdit, "upBracketPositionEdit");
			this.upBracketPositionEdit.MaxTokens = 0;
			this.upBracketPositionEdit.MinTokens = 0;
			this.upBracketPositionEdit.Name = "upBracketPositionEdit";
			this.upBracketPositionEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.upBracketPositionEdit.OriginalTextOnEnter = true;
			this.upBracketPositionEdit.RangeMax = 0.0;
			this.upBracketPositionEdit.RangeMin = 0.0;
			this.upBracketPositionEdit.RememberCorrect = true;
			this.upBracketPositionEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.upBracketPositionEdit.RoundingIncrement = 0.01;
			this.upBracketPositionEdit.Separator = ",";
			this.upBracketPositionEdit.Tag = "UC_SectionDim";
			this.upBracketWidthEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.upBracketWidthEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.upBracketWidthEdit.Complex = false;
			this.upBracketWidthEdit.ComplexSeparator = "\u00A0";
			this.upBracketWidthEdit.ComplexSpaceSeparator = false;
			this.upBracketWidthEdit.ComplexUnitOnEnd = false;
			this.upBracketWidthEdit.CorrectValue = "";
			this.upBracketWidthEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.upBracketWidthEdit.Epsilon = 0.0;
			this.upBracketWidthEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.upBracketWidthEdit, "upBracketWidthEdit");
			this.upBracketWidthEdit.MaxTokens = 0;
			this.upBracketWidthEdit.MinTokens = 0;
			this.upBracketWidthEdit.Name = "upBracketWidthEdit";
			this.upBracketWidthEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.upBracketWidthEdit.OriginalTextOnEnter = true;
			this.upBracketWidthEdit.RangeMax = 0.0;
			this.upBracketWidthEdit.RangeMin = 0.0;
			this.upBracketWidthEdit.RememberCorrect = true;
			this.upBracketWidthEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.upBracketWidthEdit.RoundingIncrement = 0.01;
			this.upBracketWidthEdit.Separator = ",";
			this.upBracketWidthEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.upBracketWidthLabel, "upBracketWidthLabel");
			this.upBracketWidthLabel.Name = "upBracketWidthLabel";
			this.upBracketThickEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.upBracketThickEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.upBracketThickEdit.Complex = false;
			this.upBracketThickEdit.ComplexSeparator = "\u00A0";
			this.upBracketThickEdit.ComplexSpaceSeparator = false;
			this.upBracketThickEdit.ComplexUnitOnEnd = false;
			this.upBracketThickEdit.CorrectValue = "";
			this.upBracketThickEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.upBracketThickEdit.Epsilon = 0.0;
			this.upBracketThickEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.upBracketThickEdit, "upBracketThickEdit");
			this.upBracketThickEdit.MaxTokens = 0;
			this.upBracketThickEdit.MinTokens = 0;
			this.upBracketThickEdit.Name = "upBracketThickEdit";
			this.upBracketThickEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.upBracketThickEdit.OriginalTextOnEnter = true;
			this.upBracketThickEdit.RangeMax = 0.0;
			this.upBracketThickEdit.RangeMin = 0.0;
			this.upBracketThickEdit.RememberCorrect = true;
			this.upBracketThickEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.upBracketThickEdit.RoundingIncrement = 0.01;
			this.upBracketThickEdit.Separator = ",";
			this.upBracketThickEdit.Tag = "UC_SectionDim";
			this.upBracketHeightEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.upBracketHeightEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.upBracketHeightEdit.Complex = false;
			this.upBracketHeightEdit.ComplexSeparator = "\u00A0";
			this.upBracketHeightEdit.ComplexSpaceSeparator = false;
			this.upBracketHeightEdit.ComplexUnitOnEnd = false;
			this.upBracketHeightEdit.CorrectValue = "";
			this.upBracketHeightEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.upBracketHeightEdit.Epsilon = 0.0;
			this.upBracketHeightEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.upBracketHeightEdit, "upBracketHeightEdit");
			this.upBracketHeightEdit.MaxTokens = 0;
			this.upBracketHeightEdit.MinTokens = 0;
			this.upBracketHeightEdit.Name = "upBracketHeightEdit";
			this.upBracketHeightEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.upBracketHeightEdit.OriginalTextOnEnter = true;
			this.upBracketHeightEdit.RangeMax = 0.0;
			this.upBracketHeightEdit.RangeMin = 0.0;
			this.upBracketHeightEdit.RememberCorrect = true;
			this.upBracketHeightEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.upBracketHeightEdit.RoundingIncrement = 0.01;
			this.upBracketHeightEdit.Separator = ",";
			this.upBracketHeightEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.upBracketThickLabel, "upBracketThickLabel");
			this.upBracketThickLabel.Name = "upBracketThickLabel";
			componentResourceManager.ApplyResources(this.upBracketHeightLabel, "upBracketHeightLabel");
			this.upBracketHeightLabel.Name = "upBracketHeightLabel";
			this.colDownBracketParamsGroup.Controls.Add(this.ebdIndexLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.tbdIndexLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.bbdIndexLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.hbdIndexLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.downLackCheck);
			this.colDownBracketParamsGroup.Controls.Add(this.downMaterLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketMaterCombo);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketPositionLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketPositionEdit);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketWidthEdit);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketWidthLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketThickEdit);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketHeightEdit);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketThickLabel);
			this.colDownBracketParamsGroup.Controls.Add(this.downBracketHeightLabel);
			componentResourceManager.ApplyResources(this.colDownBracketParamsGroup, "colDownBracketParamsGroup");
			this.colDownBracketParamsGroup.Name = "colDownBracketParamsGroup";
			this.colDownBracketParamsGroup.TabStop = false;
			this.ebdIndexLabel.IndexCoeff = 0.9;
			this.ebdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.ebdIndexLabel, "ebdIndexLabel");
			this.ebdIndexLabel.Name = "ebdIndexLabel";
			this.tbdIndexLabel.IndexCoeff = 0.9;
			this.tbdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.tbdIndexLabel, "tbdIndexLabel");
			this.tbdIndexLabel.Name = "tbdIndexLabel";
			this.bbdIndexLabel.IndexCoeff = 0.9;
			this.bbdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.bbdIndexLabel, "bbdIndexLabel");
			this.bbdIndexLabel.Name = "bbdIndexLabel";
			this.hbdIndexLabel.IndexCoeff = 0.9;
			this.hbdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.hbdIndexLabel, "hbdIndexLabel");
			this.hbdIndexLabel.Name = "hbdIndexLabel";
			componentResourceManager.ApplyResources(this.downLackCheck, "downLackCheck");
			this.downLackCheck.Name = "downLackCheck";
			this.downLackCheck.UseVisualStyleBackColor = true;
			this.downLackCheck.CheckedChanged += new global::System.EventHandler(this.downLackCheck_CheckedChanged);
			componentResourceManager.ApplyResources(this.downMaterLabel, "downMaterLabel");
			this.downMaterLabel.Name = "downMaterLabel";
			this.downBracketMaterCombo.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			componentResourceManager.ApplyResources(this.downBracketMaterCombo, "downBracketMaterCombo");
			this.downBracketMaterCombo.FormattingEnabled = true;
			this.downBracketMaterCombo.Name = "downBracketMaterCombo";
			componentResourceManager.ApplyResources(this.downBracketPositionLabel, "downBracketPositionLabel");
			this.downBracketPositionLabel.Name = "downBracketPositionLabel";
			this.downBracketPositionEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.downBracketPositionEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.downBracketPositionEdit.Complex = false;
			this.downBracketPositionEdit.ComplexSeparator = "\u00A0";
			this.downBracketPositionEdit.ComplexSpaceSeparator = false;
			this.downBracketPositionEdit.ComplexUnitOnEnd = false;
			this.downBracketPositionEdit.CorrectValue = "";
			this.downBracketPositionEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.downBracketPositionEdit.Epsilon = 0.0;
			this.downBracketPositionEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.downBracketPositionEdit, "downBracketPositionEdit");
			this.downBracketPositionEdit.MaxTokens = 0;
			this.downBracketPositionEdit.MinTokens = 0;
			this.downBracketPositionEdit.Name = "downBracketPositionEdit";
			this.downBracketPositionEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.downBracketPositionEdit.OriginalTextOnEnter = true;
			this.downBracketPositionEdit.RangeMax = 0.0;
			this.downBracketPositionEdit.RangeMin = 0.0;
			this.downBracketPositionEdit.RememberCorrect = true;
			this.downBracketPositionEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.downBracketPositionEdit.RoundingIncrement = 0.01;
			this.downBracketPositionEdit.Separator = ",";
			this.downBracketPositionEdit.Tag = "UC_SectionDim";
			this.downBracketWidthEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.downBracketWidthEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.downBracketWidthEdit.Complex = false;
			this.downBracketWidthEdit.ComplexSeparator = "\u00A0";
			this.downBracketWidthEdit.ComplexSpaceSeparator = false;
			this.downBracketWidthEdit.ComplexUnitOnEnd = false;
			this.downBracketWidthEdit.CorrectValue = "";
			this.downBracketWidthEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.downBracketWidthEdit.Epsilon = 0.0;
			this.downBracketWidthEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.downBracketWidthEdit, "downBracketWidthEdit");
			this.downBracketWidthEdit.MaxTokens = 0;
			this.downBracketWidthEdit.MinTokens = 0;
			this.downBracketWidthEdit.Name = "downBracketWidthEdit";
			this.downBracketWidthEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.downBracketWidthEdit.OriginalTextOnEnter = true;
			this.downBracketWidthEdit.RangeMax = 0.0;
			this.downBracketWidthEdit.RangeMin = 0.0;
			this.downBracketWidthEdit.RememberCorrect = true;
			this.downBracketWidthEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.downBracketWidthEdit.RoundingIncrement = 0.01;
			this.downBracketWidthEdit.Separator = ",";
			this.downBracketWidthEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.downBracketWidthLabel, "downBracketWidthLabel");
			this.downBracketWidthLabel.Name = "downBracketWidthLabel";
			this.downBracketThickEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.downBracketThickEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.downBracketThickEdit.Complex = false;
			this.downBracketThickEdit.ComplexSeparator = "\u00A0";
			this.downBracketThickEdit.ComplexSpaceSeparator = false;
			this.downBracketThickEdit.ComplexUnitOnEnd = false;
			this.downBracketThickEdit.CorrectValue = "";
			this.downBracketThickEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.downBracketThickEdit.Epsilon = 0.0;
			this.downBracketThickEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.downBracketThickEdit, "downBracketThickEdit");
			this.downBracketThickEdit.MaxTokens = 0;
			this.downBracketThickEdit.MinTokens = 0;
			this.downBracketThickEdit.Name = "downBracketThickEdit";
			this.downBracketThickEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.downBracketThickEdit.OriginalTextOnEnter = true;
			this.downBracketThickEdit.RangeMax = 0.0;
			this.downBracketThickEdit.RangeMin = 0.0;
			this.downBracketThickEdit.RememberCorrect = true;
			this.downBracketThickEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.downBracketThickEdit.RoundingIncrement = 0.01;
			this.downBracketThickEdit.Separator = ",";
			this.downBracketThickEdit.Tag = "UC_SectionDim";
			this.downBracketHeightEdit.BackColor = global::System.Drawing.Color.LightCoral;
			this.downBracketHeightEdit.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.downBracketHeightEdit.Complex = false;
			this.downBracketHeightEdit.ComplexSeparator = ";\u00A0";
			this.downBracketHeightEdit.ComplexSpaceSeparator = false;
			this.downBracketHeightEdit.ComplexUnitOnEnd = false;
			this.downBracketHeightEdit.CorrectValue = "";
			this.downBracketHeightEdit.DataType = global::Autodesk.REX.Controls.Common.EControlType.UnitLength;
			this.downBracketHeightEdit.Epsilon = 0.0;
			this.downBracketHeightEdit.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.downBracketHeightEdit, "downBracketHeightEdit");
			this.downBracketHeightEdit.MaxTokens = 0;
			this.downBracketHeightEdit.MinTokens = 0;
			this.downBracketHeightEdit.Name = "downBracketHeightEdit";
			this.downBracketHeightEdit.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.ClearValue;
			this.downBracketHeightEdit.OriginalTextOnEnter = true;
			this.downBracketHeightEdit.RangeMax = 0.0;
			this.downBracketHeightEdit.RangeMin = 0.0;
			this.downBracketHeightEdit.RememberCorrect = true;
			this.downBracketHeightEdit.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NoFractialRound;
			this.downBracketHeightEdit.RoundingIncrement = 0.01;
			this.downBracketHeightEdit.Separator = ",";
			this.downBracketHeightEdit.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(this.downBracketThickLabel, "downBracketThickLabel");
			this.downBracketThickLabel.Name = "downBracketThickLabel";
			componentResourceManager.ApplyResources(this.downBracketHeightLabel, "downBracketHeightLabel");
			this.downBracketHeightLabel.Name = "downBracketHeightLabel";
			this.pictureBox.BackColor = global::System.Drawing.Color.White;
			componentResourceManager.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBox.InitialImage = null;
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			base.Controls.Add(this.pictureBox);
			base.Controls.Add(this.colDownBracketParamsGroup);
			base.Controls.Add(this.colUpBracketParamsGroup);
			base.Controls.Add(this.frontPlateParamsGroup);
			base.Name = "UserControlPlates";
			this.VisibleChanged += new global::System.EventHandler(this.PlatesControl_Activated);
			this.Enter += new global::System.EventHandler(this.PlatesControl_Activated);
			this.frontPlateParamsGroup.ResumeLayout(false);
			this.frontPlateParamsGroup.PerformLayout();
			this.colUpBracketParamsGroup.ResumeLayout(false);
			this.colUpBracketParamsGroup.PerformLayout();
			this.colDownBracketParamsGroup.ResumeLayout(false);
			this.colDownBracketParamsGroup.PerformLayout();
			((global::System.ComponentModel.ISupportInitialize)this.pictureBox).EndInit();
			base.ResumeLayout(false);
		}

		/// <summary>
		/// Returns the vertical extent that the plate must cover before any overhang: beam depth
		/// over cos(beam angle), plus each bracket height whose type is not none, plus each
		/// existing tension plate thickness over a cosine. Example: h 0.3 at angle 0, no brackets,
		/// an upper tension plate 0.02 at angle 0 gives 0.32.
		/// </summary>
		public double GetTotalHeight()
		{
			// A side whose bracket type is none adds no height; any other type adds its full
			// height.
			double upperBracket = (base.ThisData.BracketUpper.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketUpper.height;
			double lowerBracket = (base.ThisData.BracketLower.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketLower.height;
			double upperTensionPlate = base.ThisData.TensionPlateUpper.exist ? base.ThisData.TensionPlateUpper.thick : 0.0;
			// The cosine comes from the bracket angle when that side is a bracket, otherwise from
			// the beam angle. A thickness of 0.02 at 0.5 rad becomes about 0.0228. When the plate
			// does not exist the value is 0, and it stays 0 after the division.
			upperTensionPlate /= Math.Cos((base.ThisData.BracketUpper.type == BracketParams.Type.bracket) ? base.ThisData.BracketUpper.angle : base.ThisData.Beam.angle);
			double lowerTensionPlate = base.ThisData.TensionPlateLower.exist ? base.ThisData.TensionPlateLower.thick : 0.0;
			lowerTensionPlate /= Math.Cos((base.ThisData.BracketLower.type == BracketParams.Type.bracket) ? base.ThisData.BracketLower.angle : base.ThisData.Beam.angle);
			// Beam depth is also divided by cos(beam angle). For example, h 0.3 at 0.5 rad
			// contributes about 0.342.
			return base.ThisData.Beam.Section.Dimens.h / Math.Cos(base.ThisData.Beam.angle) + lowerBracket + upperBracket + upperTensionPlate + lowerTensionPlate;
		}

		/// <summary>
		/// Sets the front plate width to the narrower of the beam and column b dimensions (0.2 and
		/// 0.25 give 0.2), then writes it to both the model and the width box.
		/// </summary>
		public void UpdateFrontWidth()
		{
			base.ThisData.Plates.Front.Params.Dimens.dimX = Math.Min(base.ThisData.Beam.Section.Dimens.b, base.ThisData.Column.Dimens.b);
			base.DFM.SetDataBase(this.frontPlateWidthEdit, base.ThisData.Plates.Front.Params.Dimens.dimX);
		}

		/// <summary>
		/// Recomputes the front plate height as GetTotalHeight() + posUp + posDown (0.32 + 0.05 +
		/// 0.05 = 0.42) and shows it in the height box.
		/// </summary>
		public void UpdateFrontHeight()
		{
			base.ThisData.Plates.Front.Params.Dimens.dimY = this.GetTotalHeight() + base.ThisData.Plates.Front.posUp + base.ThisData.Plates.Front.posDown;
			base.DFM.SetDataBase(this.frontPlateHeightEdit, base.ThisData.Plates.Front.Params.Dimens.dimY);
		}

		/// <summary>
		/// Selects index i in each material combo that has more than i items and stores i in that
		/// combo's Tag. A combo with too few items is left unchanged.
		/// </summary>
		public void SelectMaterialIndex(int i)
		{
			if (this.frontPlateMaterCombo.Items.Count > i)
			{
				this.frontPlateMaterCombo.SelectedIndex = i;
				this.frontPlateMaterCombo.Tag = i;
			}
			if (this.upBracketMaterCombo.Items.Count > i)
			{
				this.upBracketMaterCombo.SelectedIndex = i;
				this.upBracketMaterCombo.Tag = i;
			}
			if (this.downBracketMaterCombo.Items.Count > i)
			{
				this.downBracketMaterCombo.SelectedIndex = i;
				this.downBracketMaterCombo.Tag = i;
			}
		}

		/// <summary>
		/// Does nothing when no data is bound. The knee type picks the image set, and any knee type
		/// other than the two handled leaves the current image in place.
		/// </summary>
		public void UpdatePreviewImage()
		{
			GlobalParams.Type kneeType;
			if (base.ThisData != null)
			{
				kneeType = base.ThisData.Global.kneeType;
				switch (kneeType)
				{
				case GlobalParams.Type.beam2column:
					this.pictureBox.BackgroundImage = this.GetBeamToColumnImage();
					return;
				case GlobalParams.Type.beam2column_continue:
					// beam2column_continue falls out of the switch to the continuous-beam image
					// below.
					break;
				default:
					return;
				}
				this.pictureBox.BackgroundImage = this.GetContinuousBeamImage();
			}
		}

		/// <summary>
		/// Shows both column plate groups only for the three EURO2004 code numbers and UNKNOWN, and
		/// hides them for any other code. The front plate group is not affected.
		/// </summary>
		internal void UpdateGroupVisibility(JointCodeNumber codeNumber)
		{
			bool visible = codeNumber == JointCodeNumber.EURO2004 || codeNumber == JointCodeNumber.EURO2004_POL || codeNumber == JointCodeNumber.EURO2004_FRA || codeNumber == JointCodeNumber.UNKNOWN;
			this.colDownBracketParamsGroup.Visible = visible;
			this.colUpBracketParamsGroup.Visible = visible;
		}

		/// <summary>
		/// Picks the beam-to-column preview image. The upper bracket type selects the outer case,
		/// the lower bracket type the inner case, and then ColumnUp.exist and ColumnDown.exist
		/// select the image.
		/// </summary>
		private Image GetBeamToColumnImage()
		{
			Image result = null;
			// A bracket type outside none, bracket and vstiff matches no case, so the method
			// returns null.
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					// The upper plate flag is tested first; the lower plate flag then chooses
					// between the two images of that branch.
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpPlateLowPlate();
						}
						else
						{
							result = Resources.PlateBcUpPlateLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpNoneLowPlate();
					}
					else
					{
						result = Resources.PlateBcUpNoneLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateBcUpPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpNoneLowBracketPlate();
					}
					else
					{
						result = Resources.PlateBcUpNoneLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateBcUpNoneLowStiffPlate();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpNoneLowStiffPlate();
					}
					else
					{
						result = Resources.PlateBcUpNoneLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpBracketPlateLowPlate();
						}
						else
						{
							result = Resources.PlateBcUpBracketLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpBracketLowPlate();
					}
					else
					{
						result = Resources.PlateBcUpBracketLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpBracketPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateBcUpBracketPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpBracketLowBracketPlate();
					}
					else
					{
						result = Resources.PlateBcUpBracketLowBracketPlate();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpBracketPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateBcUpBracketPlateLowStiff();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpBracketLowStiffPlate();
					}
					else
					{
						result = Resources.PlateBcUpBracketLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpStiffPlateLowPlate();
						}
						else
						{
							result = Resources.PlateBcUpStiffPlateLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpStiffLowPlate();
					}
					else
					{
						result = Resources.PlateBcUpStiffLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpStiffPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateBcUpStiffPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpStiffLowBracketPlate();
					}
					else
					{
						result = Resources.PlateBcUpStiffLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateBcUpStiffPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateBcUpStiffPlateLowStiff();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateBcUpStiffLowStiffPlate();
					}
					else
					{
						result = Resources.PlateBcUpStiffLowStiff();
					}
					break;
				}
				break;
			}
			return result;
		}

		/// <summary>
		/// Same three-level selection as GetBeamToColumnImage (upper bracket type, lower bracket
		/// type, then the two column plate flags), but it draws on the continuous-beam resource
		/// images.
		/// </summary>
		private Image GetContinuousBeamImage()
		{
			Image result = null;
			// An unmatched bracket type again leaves the result null.
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpPlateLowPlate();
						}
						else
						{
							result = Resources.PlateUpPlateLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpNoneLowPlate();
					}
					else
					{
						result = Resources.PlateUpNoneLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateUpPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpNoneLowBracketPlate();
					}
					else
					{
						result = Resources.PlateUpNoneLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateUpNoneLowStiffPlate();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpNoneLowStiffPlate();
					}
					else
					{
						result = Resources.PlateUpNoneLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpBracketPlateLowPlate();
						}
						else
						{
							result = Resources.PlateUpBracketLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpBracketLowPlate();
					}
					else
					{
						result = Resources.PlateUpBracketLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpBracketPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateUpBracketPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpBracketLowBracketPlate();
					}
					else
					{
						result = Resources.PlateUpBracketLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpBracketPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateUpBracketPlateLowStiff();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpBracketLowStiffPlate();
					}
					else
					{
						result = Resources.PlateUpBracketLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpStiffPlateLowPlate();
						}
						else
						{
							result = Resources.PlateUpStiffPlateLowNone();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpStiffLowPlate();
					}
					else
					{
						result = Resources.PlateUpStiffLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpStiffPlateLowBracketPlate();
						}
						else
						{
							result = Resources.PlateUpStiffPlateLowBracket();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpStiffLowBracketPlate();
					}
					else
					{
						result = Resources.PlateUpStiffLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Plates.ColumnUp.exist)
					{
						if (base.ThisData.Plates.ColumnDown.exist)
						{
							result = Resources.PlateUpStiffPlateLowStiffPlate();
						}
						else
						{
							result = Resources.PlateUpStiffPlateLowStiff();
						}
					}
					else if (base.ThisData.Plates.ColumnDown.exist)
					{
						result = Resources.PlateUpStiffLowStiffPlate();
					}
					else
					{
						result = Resources.PlateUpStiffLowStiff();
					}
					break;
				}
				break;
			}
			return result;
		}

		/// <summary>
		/// Enables the labels, index labels and edit boxes of each column plate group from its
		/// checkbox. The material combos are handled separately through UpdateMaterialCombos at the
		/// end.
		/// </summary>
		private void UpdateColumnPlateControls()
		{
			bool flag = this.upLackCheck.Checked;
			// A ticked plate gets ClearValue as its edit boxes' disable action and an unticked one
			// gets KeepValue. The action is assigned after the Enabled state has been set.
			EOnDisable onDisableAction = flag ? EOnDisable.ClearValue : EOnDisable.KeepValue;
			this.upBracketHeightLabel.Enabled = flag;
			this.hbuIndexLabel.Enabled = flag;
			this.upBracketHeightEdit.Enabled = flag;
			this.upBracketWidthLabel.Enabled = flag;
			this.bbuIndexLabel.Enabled = flag;
			this.upBracketWidthEdit.Enabled = flag;
			this.upBracketThickLabel.Enabled = flag;
			this.tbuIndexLabel.Enabled = flag;
			this.upBracketThickEdit.Enabled = flag;
			this.upBracketPositionLabel.Enabled = flag;
			this.ebuIndexLabel.Enabled = flag;
			this.upBracketPositionEdit.Enabled = flag;
			this.upMaterLabel.Enabled = flag;
			this.upBracketHeightEdit.OnDisableAction = onDisableAction;
			this.upBracketWidthEdit.OnDisableAction = onDisableAction;
			this.upBracketThickEdit.OnDisableAction = onDisableAction;
			this.upBracketPositionEdit.OnDisableAction = onDisableAction;
			// The same steps are repeated for the lower plate, using its own checkbox.
			flag = this.downLackCheck.Checked;
			onDisableAction = (flag ? EOnDisable.ClearValue : EOnDisable.KeepValue);
			this.downBracketHeightLabel.Enabled = flag;
			this.hbdIndexLabel.Enabled = flag;
			this.downBracketHeightEdit.Enabled = flag;
			this.downBracketWidthLabel.Enabled = flag;
			this.bbdIndexLabel.Enabled = flag;
			this.downBracketWidthEdit.Enabled = flag;
			this.downBracketThickLabel.Enabled = flag;
			this.tbdIndexLabel.Enabled = flag;
			this.downBracketThickEdit.Enabled = flag;
			this.downBracketPositionLabel.Enabled = flag;
			this.ebdIndexLabel.Enabled = flag;
			this.downBracketPositionEdit.Enabled = flag;
			this.downMaterLabel.Enabled = flag;
			this.downBracketHeightEdit.OnDisableAction = onDisableAction;
			this.downBracketWidthEdit.OnDisableAction = onDisableAction;
			this.downBracketThickEdit.OnDisableAction = onDisableAction;
			this.downBracketPositionEdit.OnDisableAction = onDisableAction;
			this.UpdateMaterialCombos();
		}

		/// <summary>
		/// Fills only the upper plate fields still below 1E-12, so values that are already set are
		/// kept. Width and thickness are copied from the front plate. Position is front posUp plus
		/// two bolt diameters. Height is 0.4 × (bracket heights + beam h). Each filled value is
		/// written to the model and its edit box.
		/// </summary>
		private void SetDefaultUpperPlateDimensions()
		{
			if (base.ThisData.Plates.ColumnUp.Params.Dimens.dimX < 1E-12)
			{
				base.ThisData.Plates.ColumnUp.Params.Dimens.dimX = base.ThisData.Plates.Front.Params.Dimens.dimX;
				base.DFM.SetDataBase(this.upBracketWidthEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.dimX);
			}
			if (base.ThisData.Plates.ColumnUp.pos < 1E-12)
			{
				// For example, posUp 0.05 and bolt diameter 0.02 give 0.09, which is already on
				// the 0.005 grid.
				base.ThisData.Plates.ColumnUp.pos = this.RoundDimension(base.ThisData.Plates.Front.posUp + base.ThisData.Bolts.diameter * 2.0);
				base.DFM.SetDataBase(this.upBracketPositionEdit, base.ThisData.Plates.ColumnUp.pos);
			}
			if (base.ThisData.Plates.ColumnUp.Params.Dimens.dimY < 1E-12)
			{
				double upperBracket = (base.ThisData.BracketUpper.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketUpper.height;
				double lowerBracket = (base.ThisData.BracketLower.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketLower.height;
				// With h 0.3 and no brackets, 0.4 × 0.3 = 0.12. With a 0.157 bracket, 0.1828
				// rounds to 0.185.
				base.ThisData.Plates.ColumnUp.Params.Dimens.dimY = this.RoundDimension(0.4 * (upperBracket + lowerBracket + base.ThisData.Beam.Section.Dimens.h));
				base.DFM.SetDataBase(this.upBracketHeightEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.dimY);
			}
			if (base.ThisData.Plates.ColumnUp.Params.Dimens.thick < 1E-12)
			{
				base.ThisData.Plates.ColumnUp.Params.Dimens.thick = base.ThisData.Plates.Front.Params.Dimens.thick;
				base.DFM.SetDataBase(this.upBracketThickEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.thick);
			}
		}

		/// <summary>
		/// Fills only the lower plate fields still below 1E-12, using the same rules as the upper
		/// plate except for the position.
		/// </summary>
		private void SetDefaultLowerPlateDimensions()
		{
			if (base.ThisData.Plates.ColumnDown.Params.Dimens.dimX < 1E-12)
			{
				base.ThisData.Plates.ColumnDown.Params.Dimens.dimX = base.ThisData.Plates.Front.Params.Dimens.dimX;
				base.DFM.SetDataBase(this.downBracketWidthEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.dimX);
			}
			if (base.ThisData.Plates.ColumnDown.pos < 1E-12)
			{
				// The lower position is two bolt diameters with no posUp term. A 0.016 diameter
				// gives 0.032, which rounds to 0.03.
				base.ThisData.Plates.ColumnDown.pos = this.RoundDimension(base.ThisData.Bolts.diameter * 2.0);
				base.DFM.SetDataBase(this.downBracketPositionEdit, base.ThisData.Plates.ColumnDown.pos);
			}
			if (base.ThisData.Plates.ColumnDown.Params.Dimens.dimY < 1E-12)
			{
				double upperBracket = (base.ThisData.BracketUpper.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketUpper.height;
				double lowerBracket = (base.ThisData.BracketLower.type == BracketParams.Type.none) ? 0.0 : base.ThisData.BracketLower.height;
				base.ThisData.Plates.ColumnDown.Params.Dimens.dimY = this.RoundDimension(0.4 * (upperBracket + lowerBracket + base.ThisData.Beam.Section.Dimens.h));
				base.DFM.SetDataBase(this.downBracketHeightEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.dimY);
			}
			if (base.ThisData.Plates.ColumnDown.Params.Dimens.thick < 1E-12)
			{
				base.ThisData.Plates.ColumnDown.Params.Dimens.thick = base.ThisData.Plates.Front.Params.Dimens.thick;
				base.DFM.SetDataBase(this.downBracketThickEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.thick);
			}
		}

		/// <summary>
		/// Accepts a posUp value only if the resulting plate height stays above 1E-12. With a total
		/// of 0.32 and posDown 0.05, any value above -0.37 passes, so negative values are allowed.
		/// </summary>
		private bool ValidatePlateUpPosition(double value, IUnitObject unitObject)
		{
			double tolerance = 1E-12;
			return this.GetTotalHeight() + base.ThisData.Plates.Front.posDown + value > tolerance;
		}

		/// <summary>
		/// Mirror of ValidatePlateUpPosition for posDown: total + posUp + value must exceed 1E-12.
		/// </summary>
		private bool ValidatePlateDownPosition(double value, IUnitObject unitObject)
		{
			double tolerance = 1E-12;
			return this.GetTotalHeight() + base.ThisData.Plates.Front.posUp + value > tolerance;
		}

		/// <summary>
		/// When a default component material is set, the front combo shows that name and is
		/// disabled. Otherwise it shows the plate's own material and is enabled. The column plate
		/// combos are passed their exist flag and the default flag through ControlStateHelper.
		/// </summary>
		private void UpdateMaterialCombos()
		{
			if (base.ThisData.Global.isDefComponentMaterialSet)
			{
				this.frontPlateMaterCombo.SelectedItem = base.ThisData.Global.defComponentMaterialName;
			}
			else
			{
				this.frontPlateMaterCombo.SelectedItem = base.ThisData.Plates.Front.Params.Dimens.materialName;
			}
			this.frontPlateMaterCombo.Enabled = !base.ThisData.Global.isDefComponentMaterialSet;
			ControlStateHelper.SetComboBoxEnabled(this.upBracketMaterCombo, base.ThisData.Plates.ColumnUp.exist, base.ThisData.Global.isDefComponentMaterialSet);
			ControlStateHelper.SetComboBoxEnabled(this.downBracketMaterCombo, base.ThisData.Plates.ColumnDown.exist, base.ThisData.Global.isDefComponentMaterialSet);
		}

		/// <summary>
		/// Rounds to the nearest multiple of 0.005 base units, with halves rounded up. For example,
		/// 0.1828 × 200 = 36.56, plus 0.5 is 37.06, floored to 37, which gives 0.185.
		/// </summary>
		private double RoundDimension(double dim)
		{
			return Math.Floor(dim * 200.0 + 0.5) / 200.0;
		}

		/// <summary>
		/// The exist flag is stored first so that the preview image and the material combo state
		/// read the new value. Defaults are filled only when the box becomes ticked. Assigning
		/// Checked in code also raises this event when the value changes.
		/// </summary>
		private void upLackCheck_CheckedChanged(object sender, EventArgs e)
		{
			base.ThisData.Plates.ColumnUp.exist = this.upLackCheck.Checked;
			this.UpdatePreviewImage();
			this.UpdateColumnPlateControls();
			if (this.upLackCheck.Checked)
			{
				this.SetDefaultUpperPlateDimensions();
			}
		}

		/// <summary>
		/// Same sequence for the lower plate: store the flag, refresh the preview and controls,
		/// then fill defaults when ticked.
		/// </summary>
		private void downLackCheck_CheckedChanged(object sender, EventArgs e)
		{
			base.ThisData.Plates.ColumnDown.exist = this.downLackCheck.Checked;
			this.UpdatePreviewImage();
			this.UpdateColumnPlateControls();
			if (this.downLackCheck.Checked)
			{
				this.SetDefaultLowerPlateDimensions();
			}
		}

		/// <summary>
		/// Stores the checkbox state in the model's autoPlateHeight flag.
		/// </summary>
		private void heightUpdateCheck_CheckedChanged(object sender, EventArgs e)
		{
			base.ThisData.Plates.Front.autoPlateHeight = this.heightUpdateCheck.Checked;
		}

		/// <summary>
		/// After the height is edited, posUp is held and posDown takes up the difference. For
		/// example, height 0.45, posUp 0.05 and total 0.32 give posDown 0.08.
		/// </summary>
		private void frontPlateHeightEdit_Leave(object sender, EventArgs e)
		{
			base.ThisData.Plates.Front.Params.Dimens.dimY = base.DFM.GetDataBase(this.frontPlateHeightEdit);
			base.ThisData.Plates.Front.posDown = base.ThisData.Plates.Front.Params.Dimens.dimY - base.ThisData.Plates.Front.posUp - this.GetTotalHeight();
			base.DFM.SetDataBase(this.plateDownPositionEdit, base.ThisData.Plates.Front.posDown);
			// Each position box gets a lower bound of −(total + other position), so the height
			// cannot go below zero. Both bounds are refreshed because the height edit changed
			// posDown.
			base.DFM.SetBaseMinValue(this.plateUpPositionEdit, true, -this.GetTotalHeight() - base.ThisData.Plates.Front.posDown);
			base.DFM.SetBaseMinValue(this.plateDownPositionEdit, true, -this.GetTotalHeight() - base.ThisData.Plates.Front.posUp);
		}

		/// <summary>
		/// Reads posUp and recomputes the height with posDown unchanged. For example, total 0.32,
		/// posUp 0.06 and posDown 0.05 give 0.43. Only the lower box's bound depends on posUp, so
		/// only that bound is updated.
		/// </summary>
		private void plateUpPositionEdit_Leave(object sender, EventArgs e)
		{
			base.ThisData.Plates.Front.posUp = base.DFM.GetDataBase(this.plateUpPositionEdit);
			base.ThisData.Plates.Front.Params.Dimens.dimY = this.GetTotalHeight() + base.ThisData.Plates.Front.posUp + base.ThisData.Plates.Front.posDown;
			base.DFM.SetDataBase(this.frontPlateHeightEdit, base.ThisData.Plates.Front.Params.Dimens.dimY);
			base.DFM.SetBaseMinValue(this.plateDownPositionEdit, true, -this.GetTotalHeight() - base.ThisData.Plates.Front.posUp);
		}

		/// <summary>
		/// Symmetric to the posUp handler: the height follows the new posDown, and only the upper
		/// box's bound is refreshed.
		/// </summary>
		private void plateDownPositionEdit_Leave(object sender, EventArgs e)
		{
			base.ThisData.Plates.Front.posDown = base.DFM.GetDataBase(this.plateDownPositionEdit);
			base.ThisData.Plates.Front.Params.Dimens.dimY = this.GetTotalHeight() + base.ThisData.Plates.Front.posUp + base.ThisData.Plates.Front.posDown;
			base.DFM.SetBaseMinValue(this.plateUpPositionEdit, true, -this.GetTotalHeight() - base.ThisData.Plates.Front.posDown);
			base.DFM.SetDataBase(this.frontPlateHeightEdit, base.ThisData.Plates.Front.Params.Dimens.dimY);
		}

		/// <summary>
		/// Wired to both VisibleChanged and Enter. It refreshes the material combos only while the
		/// panel is visible, so they reflect the current default-material setting whenever the
		/// panel is shown or entered.
		/// </summary>
		private void PlatesControl_Activated(object sender, EventArgs e)
		{
			if (base.Visible)
			{
				this.UpdateMaterialCombos();
			}
		}

		/// <summary>
		/// Registers the 13 length edit boxes with DFM. Sizes get a strictly positive minimum of
		/// 1E-12, and the column plate positions get a minimum of 0. The two front position boxes
		/// have no fixed minimum here; they are bounded by the validators below and by the minimums
		/// that the Leave handlers set.
		/// </summary>
		protected override void InitializeControl_Common()
		{
			EnumUnits unitType = EnumUnits.LENGTH;
			base.DFM.AddUnitObject(this.frontPlateWidthEdit, unitType, 1);
			base.DFM.AddUnitObject(this.frontPlateHeightEdit, unitType, 1);
			base.DFM.AddUnitObject(this.frontPlateThickEdit, unitType, 1);
			base.DFM.AddUnitObject(this.plateUpPositionEdit, unitType, 1);
			base.DFM.AddUnitObject(this.plateDownPositionEdit, unitType, 1);
			base.DFM.AddUnitObject(this.upBracketWidthEdit, unitType, 1);
			base.DFM.AddUnitObject(this.upBracketHeightEdit, unitType, 1);
			base.DFM.AddUnitObject(this.upBracketThickEdit, unitType, 1);
			base.DFM.AddUnitObject(this.upBracketPositionEdit, unitType, 1);
			base.DFM.AddUnitObject(this.downBracketWidthEdit, unitType, 1);
			base.DFM.AddUnitObject(this.downBracketHeightEdit, unitType, 1);
			base.DFM.AddUnitObject(this.downBracketThickEdit, unitType, 1);
			base.DFM.AddUnitObject(this.downBracketPositionEdit, unitType, 1);
			base.DFM.SetBaseMinValue(this.frontPlateWidthEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.frontPlateHeightEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.frontPlateThickEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.upBracketHeightEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.upBracketWidthEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.upBracketThickEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.upBracketPositionEdit, true, 0.0);
			base.DFM.SetBaseMinValue(this.downBracketHeightEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.downBracketWidthEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.downBracketThickEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.downBracketPositionEdit, true, 0.0);
			base.DFM.SetUserValidFunction(this.plateDownPositionEdit, new UserValidation(this.ValidatePlateDownPosition));
			base.DFM.SetUserValidFunction(this.plateUpPositionEdit, new UserValidation(this.ValidatePlateUpPosition));
		}

		/// <summary>
		/// Copies the control values into the model. The exist flags are read first, so column
		/// plate values are copied only for plates that are ticked, and values in disabled boxes do
		/// not overwrite the model.
		/// </summary>
		protected override void SetData_Common()
		{
			REXDFM dfm = base.ThisExtension.DFM;
			base.ThisData.Plates.ColumnUp.exist = this.upLackCheck.Checked;
			base.ThisData.Plates.ColumnDown.exist = this.downLackCheck.Checked;
			base.ThisData.Plates.Front.autoPlateHeight = this.heightUpdateCheck.Checked;
			base.ThisData.Plates.Front.Params.Dimens.dimX = dfm.GetDataBase(this.frontPlateWidthEdit);
			base.ThisData.Plates.Front.Params.Dimens.dimY = dfm.GetDataBase(this.frontPlateHeightEdit);
			base.ThisData.Plates.Front.Params.Dimens.thick = dfm.GetDataBase(this.frontPlateThickEdit);
			base.ThisData.Plates.Front.posUp = dfm.GetDataBase(this.plateUpPositionEdit);
			base.ThisData.Plates.Front.posDown = dfm.GetDataBase(this.plateDownPositionEdit);
			// A material name is taken only when an item is selected. With no selection, the
			// previous name stays in the model.
			if (this.frontPlateMaterCombo.SelectedIndex > -1)
			{
				base.ThisData.Plates.Front.Params.Dimens.materialName = this.frontPlateMaterCombo.Text;
			}
			if (base.ThisData.Plates.ColumnUp.exist)
			{
				base.ThisData.Plates.ColumnUp.Params.Dimens.dimX = dfm.GetDataBase(this.upBracketWidthEdit);
				base.ThisData.Plates.ColumnUp.Params.Dimens.dimY = dfm.GetDataBase(this.upBracketHeightEdit);
				base.ThisData.Plates.ColumnUp.Params.Dimens.thick = dfm.GetDataBase(this.upBracketThickEdit);
				base.ThisData.Plates.ColumnUp.pos = dfm.GetDataBase(this.upBracketPositionEdit);
				if (this.upBracketMaterCombo.SelectedIndex > -1)
				{
					base.ThisData.Plates.ColumnUp.Params.Dimens.materialName = this.upBracketMaterCombo.Text;
				}
			}
			if (base.ThisData.Plates.ColumnDown.exist)
			{
				base.ThisData.Plates.ColumnDown.Params.Dimens.dimX = dfm.GetDataBase(this.downBracketWidthEdit);
				base.ThisData.Plates.ColumnDown.Params.Dimens.dimY = dfm.GetDataBase(this.downBracketHeightEdit);
				base.ThisData.Plates.ColumnDown.Params.Dimens.thick = dfm.GetDataBase(this.downBracketThickEdit);
				base.ThisData.Plates.ColumnDown.pos = dfm.GetDataBase(this.downBracketPositionEdit);
				if (this.downBracketMaterCombo.SelectedIndex > -1)
				{
					base.ThisData.Plates.ColumnDown.Params.Dimens.materialName = this.downBracketMaterCombo.Text;
				}
			}
		}

		/// <summary>
		/// Loads the model into the controls. Numbers come first, then the checkboxes, then the
		/// combos. The refresh calls at the end depend on the controls already holding the new
		/// state.
		/// </summary>
		protected override void SetDialog_Common()
		{
			base.DFM.SetDataBase(this.frontPlateWidthEdit, base.ThisData.Plates.Front.Params.Dimens.dimX);
			base.DFM.SetDataBase(this.frontPlateHeightEdit, base.ThisData.Plates.Front.Params.Dimens.dimY);
			base.DFM.SetDataBase(this.frontPlateThickEdit, base.ThisData.Plates.Front.Params.Dimens.thick);
			base.DFM.SetDataBase(this.plateUpPositionEdit, base.ThisData.Plates.Front.posUp);
			base.DFM.SetDataBase(this.plateDownPositionEdit, base.ThisData.Plates.Front.posDown);
			base.DFM.SetDataBase(this.upBracketWidthEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.dimX);
			base.DFM.SetDataBase(this.upBracketHeightEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.dimY);
			base.DFM.SetDataBase(this.upBracketThickEdit, base.ThisData.Plates.ColumnUp.Params.Dimens.thick);
			base.DFM.SetDataBase(this.upBracketPositionEdit, base.ThisData.Plates.ColumnUp.pos);
			base.DFM.SetDataBase(this.downBracketWidthEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.dimX);
			base.DFM.SetDataBase(this.downBracketHeightEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.dimY);
			base.DFM.SetDataBase(this.downBracketThickEdit, base.ThisData.Plates.ColumnDown.Params.Dimens.thick);
			base.DFM.SetDataBase(this.downBracketPositionEdit, base.ThisData.Plates.ColumnDown.pos);
			// Setting Checked raises CheckedChanged only when the state differs. The handler then
			// writes the exist flag, refreshes the panel and may fill default column plate
			// dimensions into the model.
			this.upLackCheck.Checked = base.ThisData.Plates.ColumnUp.exist;
			this.downLackCheck.Checked = base.ThisData.Plates.ColumnDown.exist;
			this.heightUpdateCheck.Checked = base.ThisData.Plates.Front.autoPlateHeight;
			// Clearing before AddRange keeps repeated calls from duplicating the material lists.
			this.frontPlateMaterCombo.Items.Clear();
			this.upBracketMaterCombo.Items.Clear();
			this.downBracketMaterCombo.Items.Clear();
			this.frontPlateMaterCombo.Items.AddRange(base.ThisData.Global.availableMaterials);
			this.upBracketMaterCombo.Items.AddRange(base.ThisData.Global.availableMaterials);
			this.downBracketMaterCombo.Items.AddRange(base.ThisData.Global.availableMaterials);
			if (!base.ThisData.Global.isDefComponentMaterialSet)
			{
				// FindStringExact returns -1 for a name that is not in the list, which leaves that
				// combo with no selection.
				this.frontPlateMaterCombo.SelectedIndex = this.frontPlateMaterCombo.FindStringExact(base.ThisData.Plates.Front.Params.Dimens.materialName);
				this.upBracketMaterCombo.SelectedIndex = this.upBracketMaterCombo.FindStringExact(base.ThisData.Plates.ColumnUp.Params.Dimens.materialName);
				this.downBracketMaterCombo.SelectedIndex = this.downBracketMaterCombo.FindStringExact(base.ThisData.Plates.ColumnDown.Params.Dimens.materialName);
			}
			else
			{
				this.frontPlateMaterCombo.SelectedItem = base.ThisData.Global.defComponentMaterialName;
				this.upBracketMaterCombo.SelectedItem = base.ThisData.Global.defComponentMaterialName;
				this.downBracketMaterCombo.SelectedItem = base.ThisData.Global.defComponentMaterialName;
			}
			this.UpdatePreviewImage();
			this.UpdateColumnPlateControls();
			// Group visibility depends on the main extension's code number rather than on
			// ThisData.
			this.UpdateGroupVisibility(base.ThisMainExtension.CodeNumber);
			this.UpdateMaterialCombos();
		}

		/// <summary>
		/// Applies the localised control texts through ControlStateUpdater.
		/// </summary>
		protected override void SetLayout_Common()
		{
			ControlStateUpdater.SetUserControlTexts(base.ThisExtension, this);
		}

		/// <summary>
		/// Designer container, disposed in Dispose when it is non-null.
		/// </summary>
		private IContainer components;

		private GroupBox frontPlateParamsGroup;

		private REXEditBox frontPlateThickEdit;

		private Label frontPlateThickLabel;

		/// <summary>
		/// Holds the front plate height, kept equal to GetTotalHeight() + posUp + posDown by the
		/// Leave handlers.
		/// </summary>
		private REXEditBox frontPlateHeightEdit;

		private Label frontPlateHeightLabel;

		/// <summary>
		/// Holds the front posUp. Its lower bound is set at run time by the Leave handlers, and
		/// ValidatePlateUpPosition checks it.
		/// </summary>
		private REXEditBox plateUpPositionEdit;

		/// <summary>
		/// Holds the front posDown. Its lower bound is set at run time by the Leave handlers, and
		/// ValidatePlateDownPosition checks it.
		/// </summary>
		private REXEditBox plateDownPositionEdit;

		private Label mainMaterLabel;

		private ComboBox frontPlateMaterCombo;

		private GroupBox colUpBracketParamsGroup;

		private Label upMaterLabel;

		private ComboBox upBracketMaterCombo;

		private Label upBracketPositionLabel;

		private REXEditBox upBracketPositionEdit;

		private REXEditBox upBracketWidthEdit;

		private Label upBracketWidthLabel;

		private REXEditBox upBracketThickEdit;

		private REXEditBox upBracketHeightEdit;

		private Label upBracketThickLabel;

		private Label upBracketHeightLabel;

		private REXEditBox frontPlateWidthEdit;

		private Label frontPlateWidthLabel;

		private GroupBox colDownBracketParamsGroup;

		private Label downMaterLabel;

		private ComboBox downBracketMaterCombo;

		private Label downBracketPositionLabel;

		private REXEditBox downBracketPositionEdit;

		private REXEditBox downBracketWidthEdit;

		private Label downBracketWidthLabel;

		private REXEditBox downBracketThickEdit;

		private REXEditBox downBracketHeightEdit;

		private Label downBracketThickLabel;

		private Label downBracketHeightLabel;

		private REXPictureBox pictureBox;

		/// <summary>
		/// Its checked state mirrors Plates.ColumnUp.exist and drives the enable state of the upper
		/// group.
		/// </summary>
		private CheckBox upLackCheck;

		/// <summary>
		/// Its checked state mirrors Plates.ColumnDown.exist and drives the enable state of the
		/// lower group.
		/// </summary>
		private CheckBox downLackCheck;

		/// <summary>
		/// Mirrors Plates.Front.autoPlateHeight in both directions.
		/// </summary>
		private CheckBox heightUpdateCheck;

		/// <summary>
		/// The upper group's index labels are enabled and disabled together with their edit boxes
		/// in UpdateColumnPlateControls.
		/// </summary>
		private REXIndexLabel ebuIndexLabel;

		private REXIndexLabel tbuIndexLabel;

		private REXIndexLabel bbuIndexLabel;

		private REXIndexLabel hbuIndexLabel;

		/// <summary>
		/// The lower group's index labels follow downLackCheck in the same way.
		/// </summary>
		private REXIndexLabel ebdIndexLabel;

		private REXIndexLabel tbdIndexLabel;

		private REXIndexLabel bbdIndexLabel;

		private REXIndexLabel hbdIndexLabel;

		private REXIndexLabel epdIndexLabel;

		private REXIndexLabel epuIndexLabel;

		private REXIndexLabel tpIndexLabel;

		private REXIndexLabel bpIndexLabel;

		private REXIndexLabel hbIndexLabel;
	}
}
