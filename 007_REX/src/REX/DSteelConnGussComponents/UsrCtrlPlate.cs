/*
 * A WinForms user control edits a connection's gusset plate: its dimensions, offsets and material
 * and, for simple connections, a bolted/welded choice and a picture-based type choice. The host
 * first calls SetParameters, which stores the extension, unit manager, shared data and plate and
 * picks the background picture. It then calls SetLayout to register the edit boxes with units and
 * minimums, SetDialog to load values into the controls, and SetData to write them back. The combo
 * index stands for a profile position and, for welded plates, a main-corner flag.
 * FillTypeComboBox, the selection handler and SetData all use that same mapping, and isLoading
 * keeps handlers quiet while controls are filled.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using ImageComboControls;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using REX.DSteelConnGuss;

namespace REX.DSteelConnGussComponents
{
	public class UsrCtrlPlate : REXExtensionControl
	{
		private IContainer components;

		private REXPictureBox pictureBox;

		private GroupBox plate2constructionGroupBox;

		private RadioButton WeldedRadioButton;

		private RadioButton BoltedRadioButton;

		private ImageComboBox typeComboBox;

		private CheckBox rowsCheckBox;

		private GroupBox PlateParametersGroupBox;

		private REXIndexLabel rexIndexLabel1;

		private REXIndexLabel rexIndexLabel2;

		private REXEditBox v4EditBox;

		private REXEditBox h4EditBox;

		private REXIndexLabel v2IndexLabel;

		private REXIndexLabel h2IndexLabel;

		private REXEditBox v2EditBox;

		private REXEditBox h2EditBox;

		private REXIndexLabel rexIndexLabel6;

		private REXIndexLabel rexIndexLabel5;

		private REXEditBox evEditBox;

		private REXEditBox ehEditBox;

		private REXIndexLabel rexIndexLabel3;

		private REXIndexLabel rexIndexLabel4;

		private REXEditBox v3EditBox;

		private REXEditBox h3EditBox;

		private Label label3;

		private Label e0DescriptionLabel;

		private REXIndexLabel v1IndexLabel;

		private REXIndexLabel h1IndexLabel;

		private Label label5;

		private REXEditBox v1EditBox;

		private REXEditBox h1EditBox;

		private Label Cuth2Label;

		private Label Cuth1Label;

		private Label Cutv1Label;

		private REXIndexLabel tpIndexLabel;

		private REXIndexLabel hpIndexLabel;

		private REXIndexLabel lpIndexLabel;

		private ComboBox MaterialComboBox;

		private Label MaterialLabel;

		private REXEditBox tpEditBox;

		private REXEditBox hpEditBox;

		private REXEditBox lpEditBox;

		private Label ThickLabel;

		private Label HeightLabel;

		private Label LengthLabel;

		private REXEditBox e0EditBox;

		private REXIndexLabel e0label;

		/// <summary>
		/// Shared connection data; besides the plate, the welded type choice writes
		/// plateConnectors.isPlateToMainCorner on it.
		/// </summary>
		private Data connectionData;

		private REXDFM dfm;

		/// <summary>
		/// Plate read from connectionData.gussetPlate in SetParameters; the dialog reads from and
		/// writes to this field.
		/// </summary>
		private Data.PlateParams plate;

		/// <summary>
		/// Resource names for combo pictures: entries 0–1 are used for bolted plates and 2–5 for
		/// welded ones, so six are needed when the code is CM66 or EURO.
		/// </summary>
		private string[] comboImageNames;

		private ResourceManager resourceManager;

		/// <summary>
		/// Set while SetDialog fills controls so the radio-button and combo handlers don't write
		/// half-loaded selections back into the plate.
		/// </summary>
		private bool isLoading;

		public UsrCtrlPlate()
		{
			InitializeComponent();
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
			components = new Container();
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(UsrCtrlPlate));
			pictureBox = new REXPictureBox();
			plate2constructionGroupBox = new GroupBox();
			typeComboBox = new ImageComboBox();
			rowsCheckBox = new CheckBox();
			WeldedRadioButton = new RadioButton();
			BoltedRadioButton = new RadioButton();
			PlateParametersGroupBox = new GroupBox();
			e0EditBox = new REXEditBox();
			e0label = new REXIndexLabel();
			rexIndexLabel1 = new REXIndexLabel();
			rexIndexLabel2 = new REXIndexLabel();
			v4EditBox = new REXEditBox();
			h4EditBox = new REXEditBox();
			v2IndexLabel = new REXIndexLabel();
			h2IndexLabel = new REXIndexLabel();
			v2EditBox = new REXEditBox();
			h2EditBox = new REXEditBox();
			rexIndexLabel6 = new REXIndexLabel();
			rexIndexLabel5 = new REXIndexLabel();
			evEditBox = new REXEditBox();
			ehEditBox = new REXEditBox();
			rexIndexLabel3 = new REXIndexLabel();
			rexIndexLabel4 = new REXIndexLabel();
			v3EditBox = new REXEditBox();
			h3EditBox = new REXEditBox();
			label3 = new Label();
			e0DescriptionLabel = new Label();
			v1IndexLabel = new REXIndexLabel();
			h1IndexLabel = new REXIndexLabel();
			label5 = new Label();
			v1EditBox = new REXEditBox();
			h1EditBox = new REXEditBox();
			Cuth2Label = new Label();
			Cuth1Label = new Label();
			Cutv1Label = new Label();
			tpIndexLabel = new REXIndexLabel();
			hpIndexLabel = new REXIndexLabel();
			lpIndexLabel = new REXIndexLabel();
			MaterialComboBox = new ComboBox();
			MaterialLabel = new Label();
			tpEditBox = new REXEditBox();
			hpEditBox = new REXEditBox();
			lpEditBox = new REXEditBox();
			ThickLabel = new Label();
			HeightLabel = new Label();
			LengthLabel = new Label();
			((ISupportInitialize)pictureBox).BeginInit();
			plate2constructionGroupBox.SuspendLayout();
			PlateParametersGroupBox.SuspendLayout();
			SuspendLayout();
			pictureBox.BackColor = Color.White;
			((PictureBox)pictureBox).BorderStyle = BorderStyle.FixedSingle;
			componentResourceManager.ApplyResources(pictureBox, "pictureBox");
			pictureBox.Name = "pictureBox";
			((PictureBox)pictureBox).TabStop = false;
			plate2constructionGroupBox.Controls.Add((Control)typeComboBox);
			plate2constructionGroupBox.Controls.Add((Control)rowsCheckBox);
			plate2constructionGroupBox.Controls.Add((Control)WeldedRadioButton);
			plate2constructionGroupBox.Controls.Add((Control)BoltedRadioButton);
			componentResourceManager.ApplyResources(plate2constructionGroupBox, "plate2constructionGroupBox");
			plate2constructionGroupBox.Name = "plate2constructionGroupBox";
			plate2constructionGroupBox.TabStop = false;
			typeComboBox.DrawMode = DrawMode.OwnerDrawFixed;
			typeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			typeComboBox.FormattingEnabled = true;
			componentResourceManager.ApplyResources(typeComboBox, "typeComboBox");
			typeComboBox.Name = "typeComboBox";
			typeComboBox.SelectedIndexChanged += typeComboBox_SelectedIndexChanged;
			componentResourceManager.ApplyResources(rowsCheckBox, "rowsCheckBox");
			rowsCheckBox.Name = "rowsCheckBox";
			rowsCheckBox.TabStop = false;
			rowsCheckBox.UseVisualStyleBackColor = true;
			rowsCheckBox.CheckedChanged += rowsCheckBox_CheckedChanged;
			componentResourceManager.ApplyResources(WeldedRadioButton, "WeldedRadioButton");
			WeldedRadioButton.Name = "WeldedRadioButton";
			WeldedRadioButton.TabStop = true;
			WeldedRadioButton.UseVisualStyleBackColor = true;
			componentResourceManager.ApplyResources(BoltedRadioButton, "BoltedRadioButton");
			BoltedRadioButton.Name = "BoltedRadioButton";
			BoltedRadioButton.TabStop = true;
			BoltedRadioButton.UseVisualStyleBackColor = true;
			BoltedRadioButton.CheckedChanged += BoltedRadioButton_CheckedChanged;
			PlateParametersGroupBox.Controls.Add((Control)e0EditBox);
			PlateParametersGroupBox.Controls.Add((Control)e0label);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel1);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel2);
			PlateParametersGroupBox.Controls.Add((Control)v4EditBox);
			PlateParametersGroupBox.Controls.Add((Control)h4EditBox);
			PlateParametersGroupBox.Controls.Add((Control)v2IndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)h2IndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)v2EditBox);
			PlateParametersGroupBox.Controls.Add((Control)h2EditBox);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel6);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel5);
			PlateParametersGroupBox.Controls.Add((Control)evEditBox);
			PlateParametersGroupBox.Controls.Add((Control)ehEditBox);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel3);
			PlateParametersGroupBox.Controls.Add((Control)rexIndexLabel4);
			PlateParametersGroupBox.Controls.Add((Control)v3EditBox);
			PlateParametersGroupBox.Controls.Add((Control)h3EditBox);
			PlateParametersGroupBox.Controls.Add((Control)label3);
			PlateParametersGroupBox.Controls.Add((Control)e0DescriptionLabel);
			PlateParametersGroupBox.Controls.Add((Control)v1IndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)h1IndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)label5);
			PlateParametersGroupBox.Controls.Add((Control)v1EditBox);
			PlateParametersGroupBox.Controls.Add((Control)h1EditBox);
			PlateParametersGroupBox.Controls.Add((Control)Cuth2Label);
			PlateParametersGroupBox.Controls.Add((Control)Cuth1Label);
			PlateParametersGroupBox.Controls.Add((Control)Cutv1Label);
			PlateParametersGroupBox.Controls.Add((Control)tpIndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)hpIndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)lpIndexLabel);
			PlateParametersGroupBox.Controls.Add((Control)MaterialComboBox);
			PlateParametersGroupBox.Controls.Add((Control)MaterialLabel);
			PlateParametersGroupBox.Controls.Add((Control)tpEditBox);
			PlateParametersGroupBox.Controls.Add((Control)hpEditBox);
			PlateParametersGroupBox.Controls.Add((Control)lpEditBox);
			PlateParametersGroupBox.Controls.Add((Control)ThickLabel);
			PlateParametersGroupBox.Controls.Add((Control)HeightLabel);
			PlateParametersGroupBox.Controls.Add((Control)LengthLabel);
			componentResourceManager.ApplyResources(PlateParametersGroupBox, "PlateParametersGroupBox");
			PlateParametersGroupBox.Name = "PlateParametersGroupBox";
			PlateParametersGroupBox.TabStop = false;
			e0EditBox.BackColor = SystemColors.Window;
			e0EditBox.ColorBackgroundDisabled = Color.LightGray;
			e0EditBox.Complex = false;
			e0EditBox.ComplexSpaceSeparator = false;
			e0EditBox.ComplexUnitOnEnd = false;
			e0EditBox.CorrectValue = "";
			e0EditBox.DataType = (EControlType)3;
			e0EditBox.Epsilon = 0.0;
			e0EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(e0EditBox, "e0EditBox");
			e0EditBox.MaxTokens = 0;
			e0EditBox.MinTokens = 0;
			e0EditBox.Name = "e0EditBox";
			e0EditBox.OnDisableAction = EOnDisable.oddSystem;
			e0EditBox.OriginalTextOnEnter = true;
			e0EditBox.RangeMax = 0.0;
			e0EditBox.RangeMin = 0.0;
			e0EditBox.RememberCorrect = true;
			e0EditBox.RoundingFractional = EFractialRound.frNone;
			e0EditBox.RoundingIncrement = 1E-08;
			e0EditBox.Separator = ".";
			e0label.IndexCoeff = 0.9;
			e0label.LeftAlign = false;
			componentResourceManager.ApplyResources(e0label, "e0label");
			e0label.Name = "e0label";
			componentResourceManager.ApplyResources(rexIndexLabel1, "rexIndexLabel1");
			rexIndexLabel1.IndexCoeff = 0.9;
			rexIndexLabel1.LeftAlign = false;
			rexIndexLabel1.Name = "rexIndexLabel1";
			componentResourceManager.ApplyResources(rexIndexLabel2, "rexIndexLabel2");
			rexIndexLabel2.IndexCoeff = 0.9;
			rexIndexLabel2.LeftAlign = false;
			rexIndexLabel2.Name = "rexIndexLabel2";
			v4EditBox.BackColor = Color.LightCoral;
			v4EditBox.ColorBackgroundDisabled = SystemColors.Control;
			v4EditBox.ColorBackgroundStandard = SystemColors.Window;
			v4EditBox.Complex = false;
			v4EditBox.ComplexSeparator = ",";
			v4EditBox.ComplexSpaceSeparator = false;
			v4EditBox.ComplexUnitOnEnd = false;
			v4EditBox.CorrectValue = null;
			v4EditBox.DataType = (EControlType)0;
			v4EditBox.Epsilon = 0.0;
			v4EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(v4EditBox, "v4EditBox");
			v4EditBox.MaxTokens = 0;
			v4EditBox.MinTokens = 0;
			v4EditBox.Name = "v4EditBox";
			v4EditBox.OnDisableAction = EOnDisable.oddSystem;
			v4EditBox.OriginalTextOnEnter = true;
			v4EditBox.RangeMax = 0.0;
			v4EditBox.RangeMin = 0.0;
			v4EditBox.RememberCorrect = true;
			v4EditBox.RoundingFractional = EFractialRound.frNone;
			v4EditBox.RoundingIncrement = 1E-08;
			v4EditBox.Separator = ".";
			h4EditBox.BackColor = Color.LightCoral;
			h4EditBox.ColorBackgroundDisabled = SystemColors.Control;
			h4EditBox.ColorBackgroundStandard = SystemColors.Window;
			h4EditBox.Complex = false;
			h4EditBox.ComplexSeparator = ",";
			h4EditBox.ComplexSpaceSeparator = false;
			h4EditBox.ComplexUnitOnEnd = false;
			h4EditBox.CorrectValue = null;
			h4EditBox.DataType = (EControlType)0;
			h4EditBox.Epsilon = 0.0;
			h4EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(h4EditBox, "h4EditBox");
			h4EditBox.MaxTokens = 0;
			h4EditBox.MinTokens = 0;
			h4EditBox.Name = "h4EditBox";
			h4EditBox.OnDisableAction = EOnDisable.oddSystem;
			h4EditBox.OriginalTextOnEnter = true;
			h4EditBox.RangeMax = 0.0;
			h4EditBox.RangeMin = 0.0;
			h4EditBox.RememberCorrect = true;
			h4EditBox.RoundingFractional = EFractialRound.frNone;
			h4EditBox.RoundingIncrement = 1E-08;
			h4EditBox.Separator = ".";
			componentResourceManager.ApplyResources(v2IndexLabel, "v2IndexLabel");
			v2IndexLabel.IndexCoeff = 0.9;
			v2IndexLabel.LeftAlign = false;
			v2IndexLabel.Name = "v2IndexLabel";
			componentResourceManager.ApplyResources(h2IndexLabel, "h2IndexLabel");
			h2IndexLabel.IndexCoeff = 0.9;
			h2IndexLabel.LeftAlign = false;
			h2IndexLabel.Name = "h2IndexLabel";
			v2EditBox.BackColor = Color.LightCoral;
			v2EditBox.ColorBackgroundDisabled = SystemColors.Control;
			v2EditBox.ColorBackgroundStandard = SystemColors.Window;
			v2EditBox.Complex = false;
			v2EditBox.ComplexSeparator = ",";
			v2EditBox.ComplexSpaceSeparator = false;
			v2EditBox.ComplexUnitOnEnd = false;
			v2EditBox.CorrectValue = null;
			v2EditBox.DataType = (EControlType)0;
			v2EditBox.Epsilon = 0.0;
			v2EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(v2EditBox, "v2EditBox");
			v2EditBox.MaxTokens = 0;
			v2EditBox.MinTokens = 0;
			v2EditBox.Name = "v2EditBox";
			v2EditBox.OnDisableAction = EOnDisable.oddSystem;
			v2EditBox.OriginalTextOnEnter = true;
			v2EditBox.RangeMax = 0.0;
			v2EditBox.RangeMin = 0.0;
			v2EditBox.RememberCorrect = true;
			v2EditBox.RoundingFractional = EFractialRound.frNone;
			v2EditBox.RoundingIncrement = 1E-08;
			v2EditBox.Separator = ".";
			h2EditBox.BackColor = Color.LightCoral;
			h2EditBox.ColorBackgroundDisabled = SystemColors.Control;
			h2EditBox.ColorBackgroundStandard = SystemColors.Window;
			h2EditBox.Complex = false;
			h2EditBox.ComplexSeparator = ",";
			h2EditBox.ComplexSpaceSeparator = false;
			h2EditBox.ComplexUnitOnEnd = false;
			h2EditBox.CorrectValue = null;
			h2EditBox.DataType = (EControlType)0;
			h2EditBox.Epsilon = 0.0;
			h2EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(h2EditBox, "h2EditBox");
			h2EditBox.MaxTokens = 0;
			h2EditBox.MinTokens = 0;
			h2EditBox.Name = "h2EditBox";
			h2EditBox.OnDisableAction = EOnDisable.oddSystem;
			h2EditBox.OriginalTextOnEnter = true;
			h2EditBox.RangeMax = 0.0;
			h2EditBox.RangeMin = 0.0;
			h2EditBox.RememberCorrect = true;
			h2EditBox.RoundingFractional = EFractialRound.frNone;
			h2EditBox.RoundingIncrement = 1E-08;
			h2EditBox.Separator = ".";
			componentResourceManager.ApplyResources(rexIndexLabel6, "rexIndexLabel6");
			rexIndexLabel6.IndexCoeff = 0.9;
			rexIndexLabel6.LeftAlign = false;
			rexIndexLabel6.Name = "rexIndexLabel6";
			componentResourceManager.ApplyResources(rexIndexLabel5, "rexIndexLabel5");
			rexIndexLabel5.IndexCoeff = 0.9;
			rexIndexLabel5.LeftAlign = false;
			rexIndexLabel5.Name = "rexIndexLabel5";
			evEditBox.BackColor = Color.LightCoral;
			evEditBox.ColorBackgroundDisabled = SystemColors.Control;
			evEditBox.ColorBackgroundStandard = SystemColors.Window;
			evEditBox.Complex = false;
			evEditBox.ComplexSeparator = ",";
			evEditBox.ComplexSpaceSeparator = false;
			evEditBox.ComplexUnitOnEnd = false;
			evEditBox.CorrectValue = null;
			evEditBox.DataType = (EControlType)0;
			evEditBox.Epsilon = 0.0;
			evEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(evEditBox, "evEditBox");
			evEditBox.MaxTokens = 0;
			evEditBox.MinTokens = 0;
			evEditBox.Name = "evEditBox";
			evEditBox.OnDisableAction = EOnDisable.oddSystem;
			evEditBox.OriginalTextOnEnter = true;
			evEditBox.RangeMax = 0.0;
			evEditBox.RangeMin = 0.0;
			evEditBox.RememberCorrect = true;
			evEditBox.RoundingFractional = EFractialRound.frNone;
			evEditBox.RoundingIncrement = 1E-08;
			evEditBox.Separator = ".";
			ehEditBox.BackColor = Color.LightCoral;
			ehEditBox.ColorBackgroundDisabled = SystemColors.Control;
			ehEditBox.ColorBackgroundStandard = SystemColors.Window;
			ehEditBox.Complex = false;
			ehEditBox.ComplexSeparator = ",";
			ehEditBox.ComplexSpaceSeparator = false;
			ehEditBox.ComplexUnitOnEnd = false;
			ehEditBox.CorrectValue = null;
			ehEditBox.DataType = (EControlType)0;
			ehEditBox.Epsilon = 0.0;
			ehEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(ehEditBox, "ehEditBox");
			ehEditBox.MaxTokens = 0;
			ehEditBox.MinTokens = 0;
			ehEditBox.Name = "ehEditBox";
			ehEditBox.OnDisableAction = EOnDisable.oddSystem;
			ehEditBox.OriginalTextOnEnter = true;
			ehEditBox.RangeMax = 0.0;
			ehEditBox.RangeMin = 0.0;
			ehEditBox.RememberCorrect = true;
			ehEditBox.RoundingFractional = EFractialRound.frNone;
			ehEditBox.RoundingIncrement = 1E-08;
			ehEditBox.Separator = ".";
			componentResourceManager.ApplyResources(rexIndexLabel3, "rexIndexLabel3");
			rexIndexLabel3.IndexCoeff = 0.9;
			rexIndexLabel3.LeftAlign = false;
			rexIndexLabel3.Name = "rexIndexLabel3";
			componentResourceManager.ApplyResources(rexIndexLabel4, "rexIndexLabel4");
			rexIndexLabel4.IndexCoeff = 0.9;
			rexIndexLabel4.LeftAlign = false;
			rexIndexLabel4.Name = "rexIndexLabel4";
			v3EditBox.BackColor = Color.LightCoral;
			v3EditBox.ColorBackgroundDisabled = SystemColors.Control;
			v3EditBox.ColorBackgroundStandard = SystemColors.Window;
			v3EditBox.Complex = false;
			v3EditBox.ComplexSeparator = ",";
			v3EditBox.ComplexSpaceSeparator = false;
			v3EditBox.ComplexUnitOnEnd = false;
			v3EditBox.CorrectValue = null;
			v3EditBox.DataType = (EControlType)0;
			v3EditBox.Epsilon = 0.0;
			v3EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(v3EditBox, "v3EditBox");
			v3EditBox.MaxTokens = 0;
			v3EditBox.MinTokens = 0;
			v3EditBox.Name = "v3EditBox";
			v3EditBox.OnDisableAction = EOnDisable.oddSystem;
			v3EditBox.OriginalTextOnEnter = true;
			v3EditBox.RangeMax = 0.0;
			v3EditBox.RangeMin = 0.0;
			v3EditBox.RememberCorrect = true;
			v3EditBox.RoundingFractional = EFractialRound.frNone;
			v3EditBox.RoundingIncrement = 1E-08;
			v3EditBox.Separator = ".";
			h3EditBox.BackColor = Color.LightCoral;
			h3EditBox.ColorBackgroundDisabled = SystemColors.Control;
			h3EditBox.ColorBackgroundStandard = SystemColors.Window;
			h3EditBox.Complex = false;
			h3EditBox.ComplexSeparator = ",";
			h3EditBox.ComplexSpaceSeparator = false;
			h3EditBox.ComplexUnitOnEnd = false;
			h3EditBox.CorrectValue = null;
			h3EditBox.DataType = (EControlType)0;
			h3EditBox.Epsilon = 0.0;
			h3EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(h3EditBox, "h3EditBox");
			h3EditBox.MaxTokens = 0;
			h3EditBox.MinTokens = 0;
			h3EditBox.Name = "h3EditBox";
			h3EditBox.OnDisableAction = EOnDisable.oddSystem;
			h3EditBox.OriginalTextOnEnter = true;
			h3EditBox.RangeMax = 0.0;
			h3EditBox.RangeMin = 0.0;
			h3EditBox.RememberCorrect = true;
			h3EditBox.RoundingFractional = EFractialRound.frNone;
			h3EditBox.RoundingIncrement = 1E-08;
			h3EditBox.Separator = ".";
			componentResourceManager.ApplyResources(label3, "label3");
			label3.Name = "label3";
			componentResourceManager.ApplyResources(e0DescriptionLabel, "e0DescriptionLabel");
			e0DescriptionLabel.Name = "e0DescriptionLabel";
			componentResourceManager.ApplyResources(v1IndexLabel, "v1IndexLabel");
			v1IndexLabel.IndexCoeff = 0.9;
			v1IndexLabel.LeftAlign = false;
			v1IndexLabel.Name = "v1IndexLabel";
			componentResourceManager.ApplyResources(h1IndexLabel, "h1IndexLabel");
			h1IndexLabel.IndexCoeff = 0.9;
			h1IndexLabel.LeftAlign = false;
			h1IndexLabel.Name = "h1IndexLabel";
			componentResourceManager.ApplyResources(label5, "label5");
			label5.Name = "label5";
			v1EditBox.BackColor = Color.LightCoral;
			v1EditBox.ColorBackgroundDisabled = SystemColors.Control;
			v1EditBox.ColorBackgroundStandard = SystemColors.Window;
			v1EditBox.Complex = false;
			v1EditBox.ComplexSeparator = ",";
			v1EditBox.ComplexSpaceSeparator = false;
			v1EditBox.ComplexUnitOnEnd = false;
			v1EditBox.CorrectValue = null;
			v1EditBox.DataType = (EControlType)0;
			v1EditBox.Epsilon = 0.0;
			v1EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(v1EditBox, "v1EditBox");
			v1EditBox.MaxTokens = 0;
			v1EditBox.MinTokens = 0;
			v1EditBox.Name = "v1EditBox";
			v1EditBox.OnDisableAction = EOnDisable.oddSystem;
			v1EditBox.OriginalTextOnEnter = true;
			v1EditBox.RangeMax = 0.0;
			v1EditBox.RangeMin = 0.0;
			v1EditBox.RememberCorrect = true;
			v1EditBox.RoundingFractional = EFractialRound.frNone;
			v1EditBox.RoundingIncrement = 1E-08;
			v1EditBox.Separator = ".";
			h1EditBox.BackColor = Color.LightCoral;
			h1EditBox.ColorBackgroundDisabled = SystemColors.Control;
			h1EditBox.ColorBackgroundStandard = SystemColors.Window;
			h1EditBox.Complex = false;
			h1EditBox.ComplexSeparator = ",";
			h1EditBox.ComplexSpaceSeparator = false;
			h1EditBox.ComplexUnitOnEnd = false;
			h1EditBox.CorrectValue = null;
			h1EditBox.DataType = (EControlType)0;
			h1EditBox.Epsilon = 0.0;
			h1EditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(h1EditBox, "h1EditBox");
			h1EditBox.MaxTokens = 0;
			h1EditBox.MinTokens = 0;
			h1EditBox.Name = "h1EditBox";
			h1EditBox.OnDisableAction = EOnDisable.oddSystem;
			h1EditBox.OriginalTextOnEnter = true;
			h1EditBox.RangeMax = 0.0;
			h1EditBox.RangeMin = 0.0;
			h1EditBox.RememberCorrect = true;
			h1EditBox.RoundingFractional = EFractialRound.frNone;
			h1EditBox.RoundingIncrement = 1E-08;
			h1EditBox.Separator = ".";
			componentResourceManager.ApplyResources(Cuth2Label, "Cuth2Label");
			Cuth2Label.Name = "Cuth2Label";
			componentResourceManager.ApplyResources(Cuth1Label, "Cuth1Label");
			Cuth1Label.Name = "Cuth1Label";
			componentResourceManager.ApplyResources(Cutv1Label, "Cutv1Label");
			Cutv1Label.Name = "Cutv1Label";
			componentResourceManager.ApplyResources(tpIndexLabel, "tpIndexLabel");
			tpIndexLabel.IndexCoeff = 0.9;
			tpIndexLabel.LeftAlign = false;
			tpIndexLabel.Name = "tpIndexLabel";
			componentResourceManager.ApplyResources(hpIndexLabel, "hpIndexLabel");
			hpIndexLabel.IndexCoeff = 0.9;
			hpIndexLabel.LeftAlign = false;
			hpIndexLabel.Name = "hpIndexLabel";
			componentResourceManager.ApplyResources(lpIndexLabel, "lpIndexLabel");
			lpIndexLabel.IndexCoeff = 0.9;
			lpIndexLabel.LeftAlign = false;
			lpIndexLabel.Name = "lpIndexLabel";
			MaterialComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			MaterialComboBox.FormattingEnabled = true;
			componentResourceManager.ApplyResources(MaterialComboBox, "MaterialComboBox");
			MaterialComboBox.Name = "MaterialComboBox";
			componentResourceManager.ApplyResources(MaterialLabel, "MaterialLabel");
			MaterialLabel.Name = "MaterialLabel";
			tpEditBox.BackColor = Color.LightCoral;
			tpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			tpEditBox.ColorBackgroundStandard = SystemColors.Window;
			tpEditBox.Complex = false;
			tpEditBox.ComplexSeparator = ",";
			tpEditBox.ComplexSpaceSeparator = false;
			tpEditBox.ComplexUnitOnEnd = false;
			tpEditBox.CorrectValue = null;
			tpEditBox.DataType = (EControlType)0;
			tpEditBox.Epsilon = 0.0;
			tpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(tpEditBox, "tpEditBox");
			tpEditBox.MaxTokens = 0;
			tpEditBox.MinTokens = 0;
			tpEditBox.Name = "tpEditBox";
			tpEditBox.OnDisableAction = EOnDisable.oddSystem;
			tpEditBox.OriginalTextOnEnter = true;
			tpEditBox.RangeMax = 0.0;
			tpEditBox.RangeMin = 0.0;
			tpEditBox.RememberCorrect = true;
			tpEditBox.RoundingFractional = EFractialRound.frNone;
			tpEditBox.RoundingIncrement = 1E-08;
			tpEditBox.Separator = ".";
			hpEditBox.BackColor = Color.LightCoral;
			hpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			hpEditBox.ColorBackgroundStandard = SystemColors.Window;
			hpEditBox.Complex = false;
			hpEditBox.ComplexSeparator = ",";
			hpEditBox.ComplexSpaceSeparator = false;
			hpEditBox.ComplexUnitOnEnd = false;
			hpEditBox.CorrectValue = null;
			hpEditBox.DataType = (EControlType)0;
			hpEditBox.Epsilon = 0.0;
			hpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(hpEditBox, "hpEditBox");
			hpEditBox.MaxTokens = 0;
			hpEditBox.MinTokens = 0;
			hpEditBox.Name = "hpEditBox";
			hpEditBox.OnDisableAction = EOnDisable.oddSystem;
			hpEditBox.OriginalTextOnEnter = true;
			hpEditBox.RangeMax = 0.0;
			hpEditBox.RangeMin = 0.0;
			hpEditBox.RememberCorrect = true;
			hpEditBox.RoundingFractional = EFractialRound.frNone;
			hpEditBox.RoundingIncrement = 1E-08;
			hpEditBox.Separator = ".";
			lpEditBox.BackColor = Color.LightCoral;
			lpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			lpEditBox.ColorBackgroundStandard = SystemColors.Window;
			lpEditBox.Complex = false;
			lpEditBox.ComplexSeparator = ",";
			lpEditBox.ComplexSpaceSeparator = false;
			lpEditBox.ComplexUnitOnEnd = false;
			lpEditBox.CorrectValue = null;
			lpEditBox.DataType = (EControlType)0;
			lpEditBox.Epsilon = 0.0;
			lpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(lpEditBox, "lpEditBox");
			lpEditBox.MaxTokens = 0;
			lpEditBox.MinTokens = 0;
			lpEditBox.Name = "lpEditBox";
			lpEditBox.OnDisableAction = EOnDisable.oddSystem;
			lpEditBox.OriginalTextOnEnter = true;
			lpEditBox.RangeMax = 0.0;
			lpEditBox.RangeMin = 0.0;
			lpEditBox.RememberCorrect = true;
			lpEditBox.RoundingFractional = EFractialRound.frNone;
			lpEditBox.RoundingIncrement = 1E-08;
			lpEditBox.Separator = ".";
			componentResourceManager.ApplyResources(ThickLabel, "ThickLabel");
			ThickLabel.Name = "ThickLabel";
			componentResourceManager.ApplyResources(HeightLabel, "HeightLabel");
			HeightLabel.Name = "HeightLabel";
			componentResourceManager.ApplyResources(LengthLabel, "LengthLabel");
			LengthLabel.Name = "LengthLabel";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(PlateParametersGroupBox);
			Controls.Add(plate2constructionGroupBox);
			Controls.Add(pictureBox);
			base.Name = "UsrCtrlPlate";
			((ISupportInitialize)pictureBox).EndInit();
			plate2constructionGroupBox.ResumeLayout(false);
			plate2constructionGroupBox.PerformLayout();
			PlateParametersGroupBox.ResumeLayout(false);
			PlateParametersGroupBox.PerformLayout();
			ResumeLayout(false);
		}

		/// <summary>
		/// Must run before SetLayout and SetDialog, which use dfm, connectionData and plate. img is
		/// indexed by connection type (simple 0, cross 1, flange 2), so it needs three entries. Any
		/// other type leaves the picture unchanged.
		/// </summary>
		public void SetParameters(REXExtension Ext, Data data, string[] img, string[] combos, ResourceManager ResourceManager)
		{
			ThisExtension = Ext;
			dfm = Ext.DFM;
			connectionData = data;
			plate = connectionData.gussetPlate;
			switch (connectionData.globalParams.connectionType)
			{
			case Data.GlobalParams.ConnectionType.simple:
				pictureBox.BackgroundImage = (Image)ResourceManager.GetObject(img[0]);
				break;
			case Data.GlobalParams.ConnectionType.cross:
				pictureBox.BackgroundImage = (Image)ResourceManager.GetObject(img[1]);
				break;
			case Data.GlobalParams.ConnectionType.flange:
				pictureBox.BackgroundImage = (Image)ResourceManager.GetObject(img[2]);
				break;
			}
			comboImageNames = combos;
			resourceManager = ResourceManager;
		}

		/// <summary>
		/// Registers each edit box with the unit manager so values are shown in display units but
		/// stored in base units. Also subscribes the lost-focus handler and fills the material
		/// list.
		/// </summary>
		public void SetLayout()
		{
			ControlLayoutHelper.ApplyLayout(ThisExtension, this);
			dfm.AddUnitObject(lpEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(hpEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(tpEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(h1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(v1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(h2EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(v2EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(v4EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(h4EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(v3EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(h3EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(ehEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(evEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(e0EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			// Length, height and thickness get a minimum of 1E-12 so they must be positive; the
			// offsets below only have to be non-negative.
			dfm.SetBaseMinValue(lpEditBox, true, 1E-12);
			dfm.SetBaseMinValue(hpEditBox, true, 1E-12);
			dfm.SetBaseMinValue(tpEditBox, true, 1E-12);
			dfm.SetBaseMinValue(h1EditBox, true, 0.0);
			dfm.SetBaseMinValue(v1EditBox, true, 0.0);
			dfm.SetBaseMinValue(h2EditBox, true, 0.0);
			dfm.SetBaseMinValue(v2EditBox, true, 0.0);
			dfm.SetBaseMinValue(v4EditBox, true, 0.0);
			dfm.SetBaseMinValue(h4EditBox, true, 0.0);
			dfm.SetBaseMinValue(v3EditBox, true, 0.0);
			dfm.SetBaseMinValue(h3EditBox, true, 0.0);
			dfm.SetBaseMinValue(ehEditBox, true, 0.0);
			dfm.SetBaseMinValue(evEditBox, true, 0.0);
			dfm.SetBaseMinValue(e0EditBox, true, 0.0);
			MaterialComboBox.Items.AddRange(connectionData.globalParams.availableMaterials);
			dfm.ControlUnitObjectLostFocus += Dfm_ControlUnitObjectLostFocus;
		}

		/// <summary>
		/// Loads the plate into the controls. Values pass through SetDataBase, so dfm converts them
		/// from base to display units.
		/// </summary>
		public void SetDialog()
		{
			isLoading = true;
			bool flag = connectionData.globalParams.connectionType == Data.GlobalParams.ConnectionType.simple;
			bool flag2 = connectionData.globalParams.connectionType == Data.GlobalParams.ConnectionType.flange;
			dfm.SetDataBase(lpEditBox, plate.lp);
			dfm.SetDataBase(hpEditBox, plate.hp);
			dfm.SetDataBase(tpEditBox, plate.tp);
			dfm.SetDataBase(h1EditBox, plate.h1);
			dfm.SetDataBase(v1EditBox, plate.v1);
			dfm.SetDataBase(h2EditBox, plate.h2);
			dfm.SetDataBase(v2EditBox, plate.v2);
			dfm.SetDataBase(v4EditBox, plate.v4);
			dfm.SetDataBase(h4EditBox, plate.h4);
			dfm.SetDataBase(v3EditBox, plate.v3);
			dfm.SetDataBase(h3EditBox, plate.h3);
			dfm.SetDataBase(ehEditBox, plate.eh);
			dfm.SetDataBase(evEditBox, plate.ev);
			dfm.SetDataBase(e0EditBox, plate.e0);
			MaterialComboBox.SelectedItem = plate.materialName;
			plate2constructionGroupBox.Visible = flag;
			// FillTypeComboBox builds its items from the stored fixType before the radio buttons
			// change. Checking a radio button here fires BoltedRadioButton_CheckedChanged, which
			// isLoading turns into a no-op.
			if (flag)
			{
				FillTypeComboBox();
				BoltedRadioButton.Checked = plate.fixType == Data.FixTypeParams.bolted;
				WeldedRadioButton.Checked = plate.fixType == Data.FixTypeParams.welded;
			}
			typeComboBox.Visible = flag;
			// The e0 offset is shown only for flange connections, but SetData still reads it back
			// for every type.
			e0DescriptionLabel.Visible = flag2;
			e0label.Visible = flag2;
			e0EditBox.Visible = flag2;
			rowsCheckBox.Visible = false;
			isLoading = false;
		}

		/// <summary>
		/// Copies control values back into the plate in base units. For simple connections it also
		/// stores the fixing and the type choice.
		/// </summary>
		public void SetData()
		{
			plate.lp = dfm.GetDataBase(lpEditBox);
			plate.hp = dfm.GetDataBase(hpEditBox);
			plate.tp = dfm.GetDataBase(tpEditBox);
			plate.h1 = dfm.GetDataBase(h1EditBox);
			plate.v1 = dfm.GetDataBase(v1EditBox);
			plate.h2 = dfm.GetDataBase(h2EditBox);
			plate.v2 = dfm.GetDataBase(v2EditBox);
			plate.v4 = dfm.GetDataBase(v4EditBox);
			plate.h4 = dfm.GetDataBase(h4EditBox);
			plate.v3 = dfm.GetDataBase(v3EditBox);
			plate.h3 = dfm.GetDataBase(h3EditBox);
			plate.eh = dfm.GetDataBase(ehEditBox);
			plate.ev = dfm.GetDataBase(evEditBox);
			plate.e0 = dfm.GetDataBase(e0EditBox);
			// With a drop-down list, Text is the selected item's text, or empty when nothing is
			// selected.
			plate.materialName = MaterialComboBox.Text;
			// The fixing and type choices are shown only for simple connections, so other
			// connections keep their stored values.
			if (connectionData.globalParams.connectionType != Data.GlobalParams.ConnectionType.simple)
			{
				isLoading = false;
				return;
			}
			// Anything other than a checked Bolted button counts as welded.
			plate.fixType = ((!BoltedRadioButton.Checked) ? Data.FixTypeParams.welded : Data.FixTypeParams.bolted);
			if (plate.fixType == Data.FixTypeParams.bolted)
			{
				// Bolted plates offer two pictures: index 0 means vertical and any other index
				// means diagonal.
				plate.profilePosition = ((typeComboBox.SelectedIndex != 0) ? Data.PlateParams.ProfilePosition.diagonal : Data.PlateParams.ProfilePosition.vertical);
			}
			else
			{
				// Welded mapping: 0 is corner+vertical, 1 is not corner+vertical, 2 is
				// corner+diagonal and 3 is not corner+diagonal. For example, index 3 stores
				// isPlateToMainCorner false with a diagonal profile. An index outside 0–3, such as
				// -1 with nothing selected, leaves both values as they were.
				switch (typeComboBox.SelectedIndex)
				{
				default:
					break;
				case 0:
					connectionData.plateConnectors.isPlateToMainCorner = true;
					plate.profilePosition = Data.PlateParams.ProfilePosition.vertical;
					break;
				case 1:
					connectionData.plateConnectors.isPlateToMainCorner = false;
					plate.profilePosition = Data.PlateParams.ProfilePosition.vertical;
					break;
				case 2:
					connectionData.plateConnectors.isPlateToMainCorner = true;
					plate.profilePosition = Data.PlateParams.ProfilePosition.diagonal;
					break;
				case 3:
					connectionData.plateConnectors.isPlateToMainCorner = false;
					plate.profilePosition = Data.PlateParams.ProfilePosition.diagonal;
					break;
				}
			}
			isLoading = false;
		}

		/// <summary>
		/// Rebuilds the combo's pictures and items for the current fixType and selects the entry
		/// that matches the stored state. Each ImageComboItem(n) points at picture n in the combo's
		/// image list, so images and items must be added in step.
		/// </summary>
		private void FillTypeComboBox()
		{
			typeComboBox.Items.Clear();
			typeComboBox.GetImageList().Images.Clear();
			typeComboBox.GetImageList().ImageSize = new Size(55, 55);
			switch (plate.fixType)
			{
			case Data.FixTypeParams.bolted:
				typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[0]));
				typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[1]));
				typeComboBox.Items.Add(new ImageComboItem(0));
				typeComboBox.Items.Add(new ImageComboItem(1));
				break;
			case Data.FixTypeParams.welded:
				// CM66 and EURO get four welded choices; other codes get only the first three
				// pictures, with no not-corner diagonal entry.
				if (connectionData.globalParams.code == Data.JointCodeNumber.CM66 || connectionData.globalParams.code == Data.JointCodeNumber.EURO)
				{
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[2]));
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[3]));
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[4]));
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[5]));
					typeComboBox.Items.Add(new ImageComboItem(0));
					typeComboBox.Items.Add(new ImageComboItem(1));
					typeComboBox.Items.Add(new ImageComboItem(2));
					typeComboBox.Items.Add(new ImageComboItem(3));
				}
				else
				{
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[2]));
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[3]));
					typeComboBox.GetImageList().Images.Add((Image)resourceManager.GetObject(comboImageNames[4]));
					typeComboBox.Items.Add(new ImageComboItem(0));
					typeComboBox.Items.Add(new ImageComboItem(1));
					typeComboBox.Items.Add(new ImageComboItem(2));
				}
				break;
			}
			typeComboBox.Refresh();
			if (plate.fixType == Data.FixTypeParams.bolted)
			{
				// Bolted: vertical selects 0 and diagonal selects 1, the reverse of the rule in
				// SetData.
				int selectedIndex = ((plate.profilePosition != Data.PlateParams.ProfilePosition.vertical) ? 1 : 0);
				typeComboBox.SelectedIndex = selectedIndex;
				return;
			}
			// Welded: each test checks one flag/position pair, and the last match wins. Not-corner
			// diagonal selects 3 when there are four items and 2 otherwise. Outside loading,
			// setting the index raises typeComboBox_SelectedIndexChanged, which maps index 2 back
			// to corner true.
			int selectedIndex2 = 0;
			if (connectionData.plateConnectors.isPlateToMainCorner && plate.profilePosition == Data.PlateParams.ProfilePosition.vertical)
			{
				selectedIndex2 = 0;
			}
			if (!connectionData.plateConnectors.isPlateToMainCorner && plate.profilePosition == Data.PlateParams.ProfilePosition.vertical)
			{
				selectedIndex2 = 1;
			}
			if (connectionData.plateConnectors.isPlateToMainCorner && plate.profilePosition == Data.PlateParams.ProfilePosition.diagonal)
			{
				selectedIndex2 = 2;
			}
			if (!connectionData.plateConnectors.isPlateToMainCorner && plate.profilePosition == Data.PlateParams.ProfilePosition.diagonal)
			{
				selectedIndex2 = ((connectionData.globalParams.code != Data.JointCodeNumber.CM66 && connectionData.globalParams.code != Data.JointCodeNumber.EURO) ? 2 : 3);
			}
			typeComboBox.SelectedIndex = selectedIndex2;
		}

		/// <summary>
		/// Only Bolted has this handler. Checking Welded unchecks Bolted in the same group, so both
		/// directions arrive here.
		/// </summary>
		private void BoltedRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			if (isLoading)
			{
				return;
			}
			RadioButton radioButton = sender as RadioButton;
			plate.fixType = ((!radioButton.Checked) ? Data.FixTypeParams.welded : Data.FixTypeParams.bolted);
			// The rows option is usable only for bolted plates, though SetDialog keeps it hidden.
			rowsCheckBox.Enabled = radioButton.Checked;
			FillTypeComboBox();
			// Only a welded list with four entries is reselected here. Bolted or three-entry lists
			// keep the index FillTypeComboBox chose.
			if (plate.fixType != Data.FixTypeParams.welded || typeComboBox.Items.Count < 4)
			{
				return;
			}
			if (plate.profilePosition == Data.PlateParams.ProfilePosition.diagonal)
			{
				typeComboBox.SelectedIndex = ((!connectionData.plateConnectors.isPlateToMainCorner) ? 3 : 2);
			}
			else
			{
				typeComboBox.SelectedIndex = ((!connectionData.plateConnectors.isPlateToMainCorner) ? 1 : 0);
			}
		}

		private void Dfm_ControlUnitObjectLostFocus(IUnitObject unitObject)
		{
		}

		/// <summary>
		/// Checked means vertical and unchecked means diagonal. The combo is rebuilt so its picture
		/// follows, and this handler has no isLoading check.
		/// </summary>
		private void rowsCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox checkBox = sender as CheckBox;
			plate.profilePosition = (checkBox.Checked ? Data.PlateParams.ProfilePosition.vertical : Data.PlateParams.ProfilePosition.diagonal);
			FillTypeComboBox();
		}

		/// <summary>
		/// Applies the same index mapping as SetData at once as the user picks. Writes made during
		/// SetDialog are skipped.
		/// </summary>
		private void typeComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (isLoading)
			{
				return;
			}
			if (plate.fixType == Data.FixTypeParams.bolted)
			{
				plate.profilePosition = ((typeComboBox.SelectedIndex != 0) ? Data.PlateParams.ProfilePosition.diagonal : Data.PlateParams.ProfilePosition.vertical);
				return;
			}
			switch (typeComboBox.SelectedIndex)
			{
			default:
				return;
			case 0:
				connectionData.plateConnectors.isPlateToMainCorner = true;
				plate.profilePosition = Data.PlateParams.ProfilePosition.vertical;
				return;
			case 1:
				connectionData.plateConnectors.isPlateToMainCorner = false;
				plate.profilePosition = Data.PlateParams.ProfilePosition.vertical;
				return;
			case 2:
				connectionData.plateConnectors.isPlateToMainCorner = true;
				plate.profilePosition = Data.PlateParams.ProfilePosition.diagonal;
				return;
			case 3:
				connectionData.plateConnectors.isPlateToMainCorner = false;
				plate.profilePosition = Data.PlateParams.ProfilePosition.diagonal;
				return;
			}
		}
	}
}
