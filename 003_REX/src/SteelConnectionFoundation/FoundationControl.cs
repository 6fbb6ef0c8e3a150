/*
 * Provides an editor panel for a foundation block under a steel connection: its length, width and
 * height, its concrete material and the thickness of a grout layer, all held in ThisData.Foot.
 * SetDialog_Common copies the stored values into the controls, and SetData_Common copies the
 * controls back into the stored data. SetLayout_Common uses the joint code to choose which
 * controls are shown, then calls UpdatePicture so the sketch matches. Codes 523, 524 and 526 show
 * the grout layer and the sketch with grout. Code 508 hides the three dimension rows.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.Common.Steel.Connections;
using REX.DSteelConnColumnB.Properties;

namespace SteelConnectionFoundation
{
	internal class FoundationControl : ConnectionEditing.ConnectionEditorControl
	{
		private IContainer components;

		private REXPictureBox pictureBox;

		private GroupBox foundationGroupBox;

		private REXEditBox heightEditBox;

		private REXIndexLabel heightIndexLabel;

		private Label heightLabel;

		private ComboBox concreteComboBox;

		private Label concreteLabel;

		private Label lengthLabel;

		private REXEditBox lengthEditBox;

		private REXEditBox widthEditBox;

		private REXIndexLabel widthIndexLabel;

		private Label widthLabel;

		private GroupBox groutLayerGroupBox;

		private REXIndexLabel groutThicknessIndexLabel;

		private REXEditBox groutThicknessEditBox;

		private Label groutThicknessLabel;

		private REXIndexLabel lengthIndexLabel;

		public FoundationControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
			REXUnits.EnumUnits eType = REXUnits.EnumUnits.LEN;
			// Each of the four edit boxes is registered with the same length unit type, so they
			// all go through base.DFM when values are set and read.
			base.DFM.AddUnitObject(lengthEditBox, eType, 1);
			base.DFM.AddUnitObject(widthEditBox, eType, 1);
			base.DFM.AddUnitObject(heightEditBox, eType, 1);
			base.DFM.AddUnitObject(groutThicknessEditBox, eType, 1);
		}

		protected override void SetLayout_Common()
		{
			JointCodeNumber code = base.ThisData.Global.code;
			// Only code 508 hides the dimension rows. Any other code enables them and greys them
			// out rather than hiding them if they are later disabled.
			if (508 != (int)code)
			{
				lengthLabel.Enabled = true;
				lengthIndexLabel.Enabled = true;
				lengthEditBox.Enabled = true;
				lengthEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
				widthLabel.Enabled = true;
				widthIndexLabel.Enabled = true;
				widthEditBox.Enabled = true;
				widthEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
				heightLabel.Enabled = true;
				heightIndexLabel.Enabled = true;
				heightEditBox.Enabled = true;
				heightEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			}
			else
			{
				lengthLabel.Enabled = false;
				lengthIndexLabel.Enabled = false;
				lengthEditBox.Enabled = false;
				lengthEditBox.OnDisableAction = EOnDisable.DISABLE_HIDE;
				widthLabel.Enabled = false;
				widthIndexLabel.Enabled = false;
				widthEditBox.Enabled = false;
				widthEditBox.OnDisableAction = EOnDisable.DISABLE_HIDE;
				heightLabel.Enabled = false;
				heightIndexLabel.Enabled = false;
				heightEditBox.Enabled = false;
				heightEditBox.OnDisableAction = EOnDisable.DISABLE_HIDE;
			}
			// This list of codes must match the one in UpdatePicture, or the grout fields and the
			// sketch will disagree.
			if (523 == (int)code || 524 == (int)code || 526 == (int)code)
			{
				groutLayerGroupBox.Enabled = true;
				groutThicknessEditBox.Enabled = true;
				groutThicknessEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			}
			else
			{
				groutLayerGroupBox.Enabled = false;
				groutThicknessEditBox.Enabled = false;
				groutThicknessEditBox.OnDisableAction = EOnDisable.DISABLE_HIDE;
			}
			UpdatePicture();
		}

		protected override void SetDialog_Common()
		{
			// The list is cleared before it is filled, so calling this again does not add
			// duplicate concrete names.
			concreteComboBox.Items.Clear();
			concreteComboBox.Items.AddRange(base.ThisData.Global.availableConcrets);
			// The first concrete is selected as the default. A stored name that is empty or not in
			// the list leaves this choice in place.
			concreteComboBox.SelectedIndex = 0;
			base.DFM.SetDataBase(lengthEditBox, base.ThisData.Foot.length);
			base.DFM.SetDataBase(widthEditBox, base.ThisData.Foot.width);
			base.DFM.SetDataBase(heightEditBox, base.ThisData.Foot.height);
			if (base.ThisData.Foot.materialName.Length > 0 && concreteComboBox.Items.Contains(base.ThisData.Foot.materialName)) // Mono clears the selection for an item not in the list
			{
				concreteComboBox.SelectedItem = base.ThisData.Foot.materialName;
			}
			base.DFM.SetDataBase(groutThicknessEditBox, base.ThisData.Foot.tg);
		}

		protected override void SetData_Common()
		{
			base.ThisData.Foot.length = base.DFM.GetDataBase(lengthEditBox);
			base.ThisData.Foot.width = base.DFM.GetDataBase(widthEditBox);
			base.ThisData.Foot.height = base.DFM.GetDataBase(heightEditBox);
			// With no selection (a name typed that is not in the list), the stored name is kept.
			if (concreteComboBox.SelectedItem != null)
			{
				base.ThisData.Foot.materialName = concreteComboBox.SelectedItem.ToString();
			}
			// The grout thickness is written back even when its box is disabled, so the last value
			// shown is always stored.
			base.ThisData.Foot.tg = base.DFM.GetDataBase(groutThicknessEditBox);
		}

		/// <summary>
		/// Shows the sketch with the grout layer for codes 523, 524 and 526, and the plain
		/// foundation sketch for every other code.
		/// </summary>
		public void UpdatePicture()
		{
			JointCodeNumber code = base.ThisData.Global.code;
			if (523 == (int)code || 524 == (int)code || 526 == (int)code)
			{
				pictureBox.Image = Resources.BmpFootTg();
			}
			else
			{
				pictureBox.Image = Resources.BmpFoot();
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

		/// <summary>
		/// Builds every control and applies its texts and layout from the form's resources. Each
		/// edit box takes a float rounded to 1E-08, with both range limits set to 0. The sketch
		/// with grout is shown until UpdatePicture runs.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FoundationControl));
			foundationGroupBox = new GroupBox();
			lengthIndexLabel = new REXIndexLabel();
			concreteComboBox = new ComboBox();
			concreteLabel = new Label();
			lengthLabel = new Label();
			lengthEditBox = new REXEditBox();
			widthEditBox = new REXEditBox();
			widthIndexLabel = new REXIndexLabel();
			widthLabel = new Label();
			heightEditBox = new REXEditBox();
			heightIndexLabel = new REXIndexLabel();
			heightLabel = new Label();
			groutLayerGroupBox = new GroupBox();
			groutThicknessIndexLabel = new REXIndexLabel();
			groutThicknessEditBox = new REXEditBox();
			groutThicknessLabel = new Label();
			pictureBox = new REXPictureBox();
			foundationGroupBox.SuspendLayout();
			groutLayerGroupBox.SuspendLayout();
			((ISupportInitialize)pictureBox).BeginInit();
			SuspendLayout();
			foundationGroupBox.Controls.Add(lengthIndexLabel);
			foundationGroupBox.Controls.Add(concreteComboBox);
			foundationGroupBox.Controls.Add(concreteLabel);
			foundationGroupBox.Controls.Add(lengthLabel);
			foundationGroupBox.Controls.Add(lengthEditBox);
			foundationGroupBox.Controls.Add(widthEditBox);
			foundationGroupBox.Controls.Add(widthIndexLabel);
			foundationGroupBox.Controls.Add(widthLabel);
			foundationGroupBox.Controls.Add(heightEditBox);
			foundationGroupBox.Controls.Add(heightIndexLabel);
			foundationGroupBox.Controls.Add(heightLabel);
			resources.ApplyResources(foundationGroupBox, "FoundationGroupBox");
			foundationGroupBox.Name = "FoundationGroupBox";
			foundationGroupBox.TabStop = false;
			resources.ApplyResources(lengthIndexLabel, "LIndexLabel");
			lengthIndexLabel.IndexCoeff = 0.9;
			lengthIndexLabel.LeftAlign = false;
			lengthIndexLabel.Name = "LIndexLabel";
			concreteComboBox.FormattingEnabled = true;
			resources.ApplyResources(concreteComboBox, "ConcreteComboBox");
			concreteComboBox.Name = "ConcreteComboBox";
			resources.ApplyResources(concreteLabel, "ConcreteLabel");
			concreteLabel.Name = "ConcreteLabel";
			resources.ApplyResources(lengthLabel, "LLabel");
			lengthLabel.Name = "LLabel";
			lengthEditBox.BackColor = SystemColors.Window;
			lengthEditBox.ColorBackgroundDisabled = SystemColors.Control;
			lengthEditBox.ColorBackgroundNeutral = SystemColors.Window;
			lengthEditBox.Complex = false;
			lengthEditBox.ComplexSpaceSeparator = false;
			lengthEditBox.ComplexUnitOnEnd = false;
			lengthEditBox.CorrectValue = "";
			lengthEditBox.DataType = EControlType.FLOAT;
			lengthEditBox.Epsilon = 0.0;
			lengthEditBox.InvalidCharacters = "";
			resources.ApplyResources(lengthEditBox, "LEditBox");
			lengthEditBox.MaxTokens = 0;
			lengthEditBox.MinTokens = 0;
			lengthEditBox.Name = "LEditBox";
			lengthEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			lengthEditBox.OriginalTextOnEnter = true;
			lengthEditBox.RangeMax = 0.0;
			lengthEditBox.RangeMin = 0.0;
			lengthEditBox.RememberCorrect = true;
			lengthEditBox.RoundingFractional = EFractialRound.ROUND;
			lengthEditBox.RoundingIncrement = 1E-08;
			lengthEditBox.Separator = ".";
			widthEditBox.BackColor = SystemColors.Window;
			widthEditBox.ColorBackgroundDisabled = SystemColors.Control;
			widthEditBox.ColorBackgroundNeutral = SystemColors.Window;
			widthEditBox.Complex = false;
			widthEditBox.ComplexSpaceSeparator = false;
			widthEditBox.ComplexUnitOnEnd = false;
			widthEditBox.CorrectValue = "";
			widthEditBox.DataType = EControlType.FLOAT;
			widthEditBox.Epsilon = 0.0;
			widthEditBox.InvalidCharacters = "";
			resources.ApplyResources(widthEditBox, "BEditBox");
			widthEditBox.MaxTokens = 0;
			widthEditBox.MinTokens = 0;
			widthEditBox.Name = "BEditBox";
			widthEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			widthEditBox.OriginalTextOnEnter = true;
			widthEditBox.RangeMax = 0.0;
			widthEditBox.RangeMin = 0.0;
			widthEditBox.RememberCorrect = true;
			widthEditBox.RoundingFractional = EFractialRound.ROUND;
			widthEditBox.RoundingIncrement = 1E-08;
			widthEditBox.Separator = ".";
			widthIndexLabel.IndexCoeff = 0.9;
			widthIndexLabel.LeftAlign = false;
			resources.ApplyResources(widthIndexLabel, "BIndexLabel");
			widthIndexLabel.Name = "BIndexLabel";
			resources.ApplyResources(widthLabel, "BLabel");
			widthLabel.Name = "BLabel";
			heightEditBox.BackColor = SystemColors.Window;
			heightEditBox.ColorBackgroundDisabled = SystemColors.Control;
			heightEditBox.ColorBackgroundNeutral = SystemColors.Window;
			heightEditBox.Complex = false;
			heightEditBox.ComplexSpaceSeparator = false;
			heightEditBox.ComplexUnitOnEnd = false;
			heightEditBox.CorrectValue = "";
			heightEditBox.DataType = EControlType.FLOAT;
			heightEditBox.Epsilon = 0.0;
			heightEditBox.InvalidCharacters = "";
			resources.ApplyResources(heightEditBox, "HEditBox");
			heightEditBox.MaxTokens = 0;
			heightEditBox.MinTokens = 0;
			heightEditBox.Name = "HEditBox";
			heightEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			heightEditBox.OriginalTextOnEnter = true;
			heightEditBox.RangeMax = 0.0;
			heightEditBox.RangeMin = 0.0;
			heightEditBox.RememberCorrect = true;
			heightEditBox.RoundingFractional = EFractialRound.ROUND;
			heightEditBox.RoundingIncrement = 1E-08;
			heightEditBox.Separator = ".";
			heightIndexLabel.IndexCoeff = 0.9;
			heightIndexLabel.LeftAlign = false;
			resources.ApplyResources(heightIndexLabel, "HIndexLabel");
			heightIndexLabel.Name = "HIndexLabel";
			resources.ApplyResources(heightLabel, "HLabel");
			heightLabel.Name = "HLabel";
			groutLayerGroupBox.Controls.Add(groutThicknessIndexLabel);
			groutLayerGroupBox.Controls.Add(groutThicknessEditBox);
			groutLayerGroupBox.Controls.Add(groutThicknessLabel);
			resources.ApplyResources(groutLayerGroupBox, "GroutLayerGroupBox");
			groutLayerGroupBox.Name = "GroutLayerGroupBox";
			groutLayerGroupBox.TabStop = false;
			groutThicknessIndexLabel.IndexCoeff = 0.9;
			groutThicknessIndexLabel.LeftAlign = false;
			resources.ApplyResources(groutThicknessIndexLabel, "tgIndexLabel");
			groutThicknessIndexLabel.Name = "tgIndexLabel";
			groutThicknessEditBox.BackColor = SystemColors.Window;
			groutThicknessEditBox.ColorBackgroundDisabled = SystemColors.Control;
			groutThicknessEditBox.ColorBackgroundNeutral = SystemColors.Window;
			groutThicknessEditBox.Complex = false;
			groutThicknessEditBox.ComplexSpaceSeparator = false;
			groutThicknessEditBox.ComplexUnitOnEnd = false;
			groutThicknessEditBox.CorrectValue = "";
			groutThicknessEditBox.DataType = EControlType.FLOAT;
			groutThicknessEditBox.Epsilon = 0.0;
			groutThicknessEditBox.InvalidCharacters = "";
			resources.ApplyResources(groutThicknessEditBox, "tgEditBox");
			groutThicknessEditBox.MaxTokens = 0;
			groutThicknessEditBox.MinTokens = 0;
			groutThicknessEditBox.Name = "tgEditBox";
			groutThicknessEditBox.OnDisableAction = EOnDisable.DISABLE_GREYOUT;
			groutThicknessEditBox.OriginalTextOnEnter = true;
			groutThicknessEditBox.RangeMax = 0.0;
			groutThicknessEditBox.RangeMin = 0.0;
			groutThicknessEditBox.RememberCorrect = true;
			groutThicknessEditBox.RoundingFractional = EFractialRound.ROUND;
			groutThicknessEditBox.RoundingIncrement = 1E-08;
			groutThicknessEditBox.Separator = ".";
			resources.ApplyResources(groutThicknessLabel, "ThickLabel");
			groutThicknessLabel.Name = "ThickLabel";
			pictureBox.BackColor = Color.White;
			pictureBox.BorderStyle = BorderStyle.FixedSingle;
			pictureBox.Image = Resources.BmpFootTg();
			resources.ApplyResources(pictureBox, "pictureBox");
			pictureBox.Name = "pictureBox";
			pictureBox.TabStop = false;
			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(groutLayerGroupBox);
			Controls.Add(foundationGroupBox);
			Controls.Add(pictureBox);
			Name = "UsrCtrlFoot";
			foundationGroupBox.ResumeLayout(false);
			foundationGroupBox.PerformLayout();
			groutLayerGroupBox.ResumeLayout(false);
			groutLayerGroupBox.PerformLayout();
			((ISupportInitialize)pictureBox).EndInit();
			ResumeLayout(false);
		}
	}
}
