using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.REX.Controls;
using REX.Common.Engine.Controls;

namespace BearingUi
{
	partial class BearingControl : ConnectionEditing.ConnectionEditorControl
	{
		private System.ComponentModel.IContainer components;

		#region Windows Form Designer generated code

		private REXPictureBox pictureBox;
		private GroupBox BearingGroupBox;
		private GroupBox BearingPlateGroupBox;
		private REXIndexLabel tbIndexLabel;
		private REXIndexLabel bbIndexLabel;
		private REXIndexLabel lbIndexLabel;
		private REXEditBox lbEditBox;
		private REXEditBox bbEditBox;
		private REXEditBox tbEditBox;
		private ComboBox bMaterialComboBox;
		private System.Windows.Forms.Label lbLabel;
		private System.Windows.Forms.Label tbLabel;
		private System.Windows.Forms.Label bbLabel;
		private System.Windows.Forms.Label bMaterialLabel;
		private REXIndexLabel tbpIndexLabel;
		private REXIndexLabel bbpIndexLabe2;
		private REXIndexLabel lbpIndexLabel;
		private REXEditBox lbpEditBox;
		private REXEditBox bbpEditBox;
		private REXEditBox tbpEditBox;
		private ComboBox bpMaterialComboBox;
		private System.Windows.Forms.Label bpMaterialLabel;
		private System.Windows.Forms.Label tbpLabel;
		private System.Windows.Forms.Label lbpLabel;
		private REXIndexLabel tblIndexLabel;
		private REXEditBox tblEditBox;
		private System.Windows.Forms.Label tblLabel;

		private void InitializeComponent()
		{
			System.Windows.Forms.Label bbpLabel;
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BearingControl));
			this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
			this.BearingGroupBox = new System.Windows.Forms.GroupBox();
			this.tbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.bbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.lbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.lbEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.bbEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.tbEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.bMaterialComboBox = new System.Windows.Forms.ComboBox();
			this.bMaterialLabel = new System.Windows.Forms.Label();
			this.tbLabel = new System.Windows.Forms.Label();
			this.bbLabel = new System.Windows.Forms.Label();
			this.lbLabel = new System.Windows.Forms.Label();
			this.BearingPlateGroupBox = new System.Windows.Forms.GroupBox();
			this.tbpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.bbpIndexLabe2 = new REX.Common.Engine.Controls.REXIndexLabel();
			this.lbpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.lbpEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.bbpEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.tbpEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.bpMaterialComboBox = new System.Windows.Forms.ComboBox();
			this.bpMaterialLabel = new System.Windows.Forms.Label();
			this.tbpLabel = new System.Windows.Forms.Label();
			this.lbpLabel = new System.Windows.Forms.Label();
			this.tblIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.tblEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.tblLabel = new System.Windows.Forms.Label();
			bbpLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.BearingGroupBox.SuspendLayout();
			this.BearingPlateGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// bbpLabel
			// 
			resources.ApplyResources(bbpLabel, "bbpLabel");
			bbpLabel.Name = "bbpLabel";
			// 
			// pictureBox
			// 
			this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.Image = global::REX.DSteelConnColumnB.Properties.Resources.BmpBearing();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
			// 
			// BearingGroupBox
			// 
			this.BearingGroupBox.Controls.Add(this.tbIndexLabel);
			this.BearingGroupBox.Controls.Add(this.bbIndexLabel);
			this.BearingGroupBox.Controls.Add(this.lbIndexLabel);
			this.BearingGroupBox.Controls.Add(this.lbEditBox);
			this.BearingGroupBox.Controls.Add(this.bbEditBox);
			this.BearingGroupBox.Controls.Add(this.tbEditBox);
			this.BearingGroupBox.Controls.Add(this.bMaterialComboBox);
			this.BearingGroupBox.Controls.Add(this.bMaterialLabel);
			this.BearingGroupBox.Controls.Add(this.tbLabel);
			this.BearingGroupBox.Controls.Add(this.bbLabel);
			this.BearingGroupBox.Controls.Add(this.lbLabel);
			resources.ApplyResources(this.BearingGroupBox, "BearingGroupBox");
			this.BearingGroupBox.Name = "BearingGroupBox";
			this.BearingGroupBox.TabStop = false;
			// 
			// tbIndexLabel
			// 
			this.tbIndexLabel.IndexCoeff = 0.9D;
			this.tbIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.tbIndexLabel, "tbIndexLabel");
			this.tbIndexLabel.Name = "tbIndexLabel";
			// 
			// bbIndexLabel
			// 
			this.bbIndexLabel.IndexCoeff = 0.9D;
			this.bbIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.bbIndexLabel, "bbIndexLabel");
			this.bbIndexLabel.Name = "bbIndexLabel";
			// 
			// lbIndexLabel
			// 
			this.lbIndexLabel.IndexCoeff = 0.9D;
			this.lbIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.lbIndexLabel, "lbIndexLabel");
			this.lbIndexLabel.Name = "lbIndexLabel";
			// 
			// lbEditBox
			// 
			this.lbEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.lbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.lbEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.lbEditBox.Complex = false;
			this.lbEditBox.ComplexSpaceSeparator = false;
			this.lbEditBox.ComplexUnitOnEnd = false;
			this.lbEditBox.CorrectValue = "";
			this.lbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.lbEditBox.Epsilon = 0D;
			this.lbEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.lbEditBox, "lbEditBox");
			this.lbEditBox.MaxTokens = 0;
			this.lbEditBox.MinTokens = 0;
			this.lbEditBox.Name = "lbEditBox";
			this.lbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.lbEditBox.OriginalTextOnEnter = true;
			this.lbEditBox.RangeMax = 0D;
			this.lbEditBox.RangeMin = 0D;
			this.lbEditBox.RememberCorrect = true;
			this.lbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.lbEditBox.RoundingIncrement = 1E-08D;
			this.lbEditBox.Separator = ".";
			// 
			// bbEditBox
			// 
			this.bbEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.bbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.bbEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.bbEditBox.Complex = false;
			this.bbEditBox.ComplexSpaceSeparator = false;
			this.bbEditBox.ComplexUnitOnEnd = false;
			this.bbEditBox.CorrectValue = "";
			this.bbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.bbEditBox.Epsilon = 0D;
			this.bbEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.bbEditBox, "bbEditBox");
			this.bbEditBox.MaxTokens = 0;
			this.bbEditBox.MinTokens = 0;
			this.bbEditBox.Name = "bbEditBox";
			this.bbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.bbEditBox.OriginalTextOnEnter = true;
			this.bbEditBox.RangeMax = 0D;
			this.bbEditBox.RangeMin = 0D;
			this.bbEditBox.RememberCorrect = true;
			this.bbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.bbEditBox.RoundingIncrement = 1E-08D;
			this.bbEditBox.Separator = ".";
			// 
			// tbEditBox
			// 
			this.tbEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.tbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.tbEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.tbEditBox.Complex = false;
			this.tbEditBox.ComplexSpaceSeparator = false;
			this.tbEditBox.ComplexUnitOnEnd = false;
			this.tbEditBox.CorrectValue = "";
			this.tbEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.tbEditBox.Epsilon = 0D;
			this.tbEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.tbEditBox, "tbEditBox");
			this.tbEditBox.MaxTokens = 0;
			this.tbEditBox.MinTokens = 0;
			this.tbEditBox.Name = "tbEditBox";
			this.tbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.tbEditBox.OriginalTextOnEnter = true;
			this.tbEditBox.RangeMax = 0D;
			this.tbEditBox.RangeMin = 0D;
			this.tbEditBox.RememberCorrect = true;
			this.tbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.tbEditBox.RoundingIncrement = 1E-08D;
			this.tbEditBox.Separator = ".";
			// 
			// bMaterialComboBox
			// 
			this.bMaterialComboBox.FormattingEnabled = true;
			resources.ApplyResources(this.bMaterialComboBox, "bMaterialComboBox");
			this.bMaterialComboBox.Name = "bMaterialComboBox";
			// 
			// bMaterialLabel
			// 
			resources.ApplyResources(this.bMaterialLabel, "bMaterialLabel");
			this.bMaterialLabel.Name = "bMaterialLabel";
			// 
			// tbLabel
			// 
			resources.ApplyResources(this.tbLabel, "tbLabel");
			this.tbLabel.Name = "tbLabel";
			// 
			// bbLabel
			// 
			resources.ApplyResources(this.bbLabel, "bbLabel");
			this.bbLabel.Name = "bbLabel";
			// 
			// lbLabel
			// 
			resources.ApplyResources(this.lbLabel, "lbLabel");
			this.lbLabel.Name = "lbLabel";
			// 
			// BearingPlateGroupBox
			// 
			this.BearingPlateGroupBox.Controls.Add(this.tbpIndexLabel);
			this.BearingPlateGroupBox.Controls.Add(this.bbpIndexLabe2);
			this.BearingPlateGroupBox.Controls.Add(this.lbpIndexLabel);
			this.BearingPlateGroupBox.Controls.Add(this.lbpEditBox);
			this.BearingPlateGroupBox.Controls.Add(this.bbpEditBox);
			this.BearingPlateGroupBox.Controls.Add(this.tbpEditBox);
			this.BearingPlateGroupBox.Controls.Add(this.bpMaterialComboBox);
			this.BearingPlateGroupBox.Controls.Add(this.bpMaterialLabel);
			this.BearingPlateGroupBox.Controls.Add(this.tbpLabel);
			this.BearingPlateGroupBox.Controls.Add(bbpLabel);
			this.BearingPlateGroupBox.Controls.Add(this.lbpLabel);
			resources.ApplyResources(this.BearingPlateGroupBox, "BearingPlateGroupBox");
			this.BearingPlateGroupBox.Name = "BearingPlateGroupBox";
			this.BearingPlateGroupBox.TabStop = false;
			// 
			// tbpIndexLabel
			// 
			this.tbpIndexLabel.IndexCoeff = 0.9D;
			this.tbpIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.tbpIndexLabel, "tbpIndexLabel");
			this.tbpIndexLabel.Name = "tbpIndexLabel";
			// 
			// bbpIndexLabe2
			// 
			this.bbpIndexLabe2.IndexCoeff = 0.9D;
			this.bbpIndexLabe2.LeftAlign = false;
			resources.ApplyResources(this.bbpIndexLabe2, "bbpIndexLabe2");
			this.bbpIndexLabe2.Name = "bbpIndexLabe2";
			// 
			// lbpIndexLabel
			// 
			this.lbpIndexLabel.IndexCoeff = 0.9D;
			this.lbpIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.lbpIndexLabel, "lbpIndexLabel");
			this.lbpIndexLabel.Name = "lbpIndexLabel";
			// 
			// lbpEditBox
			// 
			this.lbpEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.lbpEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.lbpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.lbpEditBox.Complex = false;
			this.lbpEditBox.ComplexSpaceSeparator = false;
			this.lbpEditBox.ComplexUnitOnEnd = false;
			this.lbpEditBox.CorrectValue = "";
			this.lbpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.lbpEditBox.Epsilon = 0D;
			this.lbpEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.lbpEditBox, "lbpEditBox");
			this.lbpEditBox.MaxTokens = 0;
			this.lbpEditBox.MinTokens = 0;
			this.lbpEditBox.Name = "lbpEditBox";
			this.lbpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.lbpEditBox.OriginalTextOnEnter = true;
			this.lbpEditBox.RangeMax = 0D;
			this.lbpEditBox.RangeMin = 0D;
			this.lbpEditBox.RememberCorrect = true;
			this.lbpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.lbpEditBox.RoundingIncrement = 1E-08D;
			this.lbpEditBox.Separator = ".";
			// 
			// bbpEditBox
			// 
			this.bbpEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.bbpEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.bbpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.bbpEditBox.Complex = false;
			this.bbpEditBox.ComplexSpaceSeparator = false;
			this.bbpEditBox.ComplexUnitOnEnd = false;
			this.bbpEditBox.CorrectValue = "";
			this.bbpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.bbpEditBox.Epsilon = 0D;
			this.bbpEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.bbpEditBox, "bbpEditBox");
			this.bbpEditBox.MaxTokens = 0;
			this.bbpEditBox.MinTokens = 0;
			this.bbpEditBox.Name = "bbpEditBox";
			this.bbpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.bbpEditBox.OriginalTextOnEnter = true;
			this.bbpEditBox.RangeMax = 0D;
			this.bbpEditBox.RangeMin = 0D;
			this.bbpEditBox.RememberCorrect = true;
			this.bbpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.bbpEditBox.RoundingIncrement = 1E-08D;
			this.bbpEditBox.Separator = ".";
			// 
			// tbpEditBox
			// 
			this.tbpEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.tbpEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.tbpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.tbpEditBox.Complex = false;
			this.tbpEditBox.ComplexSpaceSeparator = false;
			this.tbpEditBox.ComplexUnitOnEnd = false;
			this.tbpEditBox.CorrectValue = "";
			this.tbpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.tbpEditBox.Epsilon = 0D;
			this.tbpEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.tbpEditBox, "tbpEditBox");
			this.tbpEditBox.MaxTokens = 0;
			this.tbpEditBox.MinTokens = 0;
			this.tbpEditBox.Name = "tbpEditBox";
			this.tbpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.tbpEditBox.OriginalTextOnEnter = true;
			this.tbpEditBox.RangeMax = 0D;
			this.tbpEditBox.RangeMin = 0D;
			this.tbpEditBox.RememberCorrect = true;
			this.tbpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.tbpEditBox.RoundingIncrement = 1E-08D;
			this.tbpEditBox.Separator = ".";
			// 
			// bpMaterialComboBox
			// 
			this.bpMaterialComboBox.FormattingEnabled = true;
			resources.ApplyResources(this.bpMaterialComboBox, "bpMaterialComboBox");
			this.bpMaterialComboBox.Name = "bpMaterialComboBox";
			// 
			// bpMaterialLabel
			// 
			resources.ApplyResources(this.bpMaterialLabel, "bpMaterialLabel");
			this.bpMaterialLabel.Name = "bpMaterialLabel";
			// 
			// tbpLabel
			// 
			resources.ApplyResources(this.tbpLabel, "tbpLabel");
			this.tbpLabel.Name = "tbpLabel";
			// 
			// lbpLabel
			// 
			resources.ApplyResources(this.lbpLabel, "lbpLabel");
			this.lbpLabel.Name = "lbpLabel";
			// 
			// tblIndexLabel
			// 
			this.tblIndexLabel.IndexCoeff = 0.9D;
			this.tblIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.tblIndexLabel, "tblIndexLabel");
			this.tblIndexLabel.Name = "tblIndexLabel";
			// 
			// tblEditBox
			// 
			this.tblEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.tblEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
			this.tblEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.tblEditBox.Complex = false;
			this.tblEditBox.ComplexSpaceSeparator = false;
			this.tblEditBox.ComplexUnitOnEnd = false;
			this.tblEditBox.CorrectValue = "";
			this.tblEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Units_Float;
			this.tblEditBox.Epsilon = 0D;
			this.tblEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.tblEditBox, "tblEditBox");
			this.tblEditBox.MaxTokens = 0;
			this.tblEditBox.MinTokens = 0;
			this.tblEditBox.Name = "tblEditBox";
			this.tblEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Gray;
			this.tblEditBox.OriginalTextOnEnter = true;
			this.tblEditBox.RangeMax = 0D;
			this.tblEditBox.RangeMin = 0D;
			this.tblEditBox.RememberCorrect = true;
			this.tblEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.tblEditBox.RoundingIncrement = 1E-08D;
			this.tblEditBox.Separator = ".";
			// 
			// tblLabel
			// 
			resources.ApplyResources(this.tblLabel, "tblLabel");
			this.tblLabel.Name = "tblLabel";
			// 
			// BearingControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tblIndexLabel);
			this.Controls.Add(this.tblEditBox);
			this.Controls.Add(this.tblLabel);
			this.Controls.Add(this.BearingPlateGroupBox);
			this.Controls.Add(this.BearingGroupBox);
			this.Controls.Add(this.pictureBox);
			this.Name = "UsrCtrlBearing";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.BearingGroupBox.ResumeLayout(false);
			this.BearingGroupBox.PerformLayout();
			this.BearingPlateGroupBox.ResumeLayout(false);
			this.BearingPlateGroupBox.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
