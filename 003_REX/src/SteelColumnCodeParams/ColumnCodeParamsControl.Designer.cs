namespace SteelColumnCodeParams
{
	internal partial class ColumnCodeParamsControl : global::ConnectionEditing.ConnectionEditorControl
	{
		private void InitializeComponent()
		{
			global::System.ComponentModel.ComponentResourceManager componentResourceManager = new global::System.ComponentModel.ComponentResourceManager(typeof(ColumnCodeParamsControl));
			this.LengthLabel = new global::System.Windows.Forms.Label();
			this.LcEditBox = new global::Autodesk.REX.Controls.REXEditBox();
			this.LcIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.FrameTypeGroupBox = new global::System.Windows.Forms.GroupBox();
			this.NoSwayRadioButton = new global::System.Windows.Forms.RadioButton();
			this.SwayRadioButton = new global::System.Windows.Forms.RadioButton();
			this.ConcreteTypeGroupBox = new global::System.Windows.Forms.GroupBox();
			this.NoCrackedRadioButton = new global::System.Windows.Forms.RadioButton();
			this.CrackedRadioButton = new global::System.Windows.Forms.RadioButton();
			this.GroutLayerGroupBox = new global::System.Windows.Forms.GroupBox();
			this.CfdIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.fckgIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.CfdEditBox = new global::Autodesk.REX.Controls.REXEditBox();
			this.fckgEditBox = new global::Autodesk.REX.Controls.REXEditBox();
			this.FrictionCoeffLabel = new global::System.Windows.Forms.Label();
			this.CharacteristicResistanceLabel = new global::System.Windows.Forms.Label();
			this.anchorsGroupBox = new global::System.Windows.Forms.GroupBox();
			this.betaEditBox = new global::Autodesk.REX.Controls.REXEditBox();
			this.betaIndexLabel = new global::REX.Common.Engine.Controls.REXIndexLabel();
			this.betaLabel = new global::System.Windows.Forms.Label();
			this.FrameTypeGroupBox.SuspendLayout();
			this.ConcreteTypeGroupBox.SuspendLayout();
			this.GroutLayerGroupBox.SuspendLayout();
			this.anchorsGroupBox.SuspendLayout();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.LengthLabel, "LengthLabel");
			this.LengthLabel.Name = "LengthLabel";
			this.LcEditBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.LcEditBox.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.LcEditBox.Complex = false;
			this.LcEditBox.ComplexSpaceSeparator = false;
			this.LcEditBox.ComplexUnitOnEnd = false;
			this.LcEditBox.CorrectValue = "";
			this.LcEditBox.DataType = global::Autodesk.REX.Controls.Common.EControlType.ANGLE;
			this.LcEditBox.Epsilon = 0.0;
			this.LcEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.LcEditBox, "LcEditBox");
			this.LcEditBox.MaxTokens = 0;
			this.LcEditBox.MinTokens = 0;
			this.LcEditBox.Name = "LcEditBox";
			this.LcEditBox.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.LEAVE;
			this.LcEditBox.OriginalTextOnEnter = true;
			this.LcEditBox.RangeMax = 0.0;
			this.LcEditBox.RangeMin = 0.0;
			this.LcEditBox.RememberCorrect = true;
			this.LcEditBox.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.LcEditBox.RoundingIncrement = 1E-08;
			this.LcEditBox.Separator = ".";
			this.LcIndexLabel.IndexCoeff = 0.9;
			this.LcIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.LcIndexLabel, "LcIndexLabel");
			this.LcIndexLabel.Name = "LcIndexLabel";
			this.FrameTypeGroupBox.Controls.Add(this.NoSwayRadioButton);
			this.FrameTypeGroupBox.Controls.Add(this.SwayRadioButton);
			componentResourceManager.ApplyResources(this.FrameTypeGroupBox, "FrameTypeGroupBox");
			this.FrameTypeGroupBox.Name = "FrameTypeGroupBox";
			this.FrameTypeGroupBox.TabStop = false;
			componentResourceManager.ApplyResources(this.NoSwayRadioButton, "NoSwayRadioButton");
			this.NoSwayRadioButton.Name = "NoSwayRadioButton";
			this.NoSwayRadioButton.TabStop = true;
			this.NoSwayRadioButton.UseVisualStyleBackColor = true;
			componentResourceManager.ApplyResources(this.SwayRadioButton, "SwayRadioButton");
			this.SwayRadioButton.Name = "SwayRadioButton";
			this.SwayRadioButton.TabStop = true;
			this.SwayRadioButton.UseVisualStyleBackColor = true;
			this.ConcreteTypeGroupBox.Controls.Add(this.NoCrackedRadioButton);
			this.ConcreteTypeGroupBox.Controls.Add(this.CrackedRadioButton);
			componentResourceManager.ApplyResources(this.ConcreteTypeGroupBox, "ConcreteTypeGroupBox");
			this.ConcreteTypeGroupBox.Name = "ConcreteTypeGroupBox";
			this.ConcreteTypeGroupBox.TabStop = false;
			componentResourceManager.ApplyResources(this.NoCrackedRadioButton, "NoCrackedRadioButton");
			this.NoCrackedRadioButton.Name = "NoCrackedRadioButton";
			this.NoCrackedRadioButton.TabStop = true;
			this.NoCrackedRadioButton.UseVisualStyleBackColor = true;
			componentResourceManager.ApplyResources(this.CrackedRadioButton, "CrackedRadioButton");
			this.CrackedRadioButton.Name = "CrackedRadioButton";
			this.CrackedRadioButton.TabStop = true;
			this.CrackedRadioButton.UseVisualStyleBackColor = true;
			this.GroutLayerGroupBox.Controls.Add(this.CfdIndexLabel);
			this.GroutLayerGroupBox.Controls.Add(this.fckgIndexLabel);
			this.GroutLayerGroupBox.Controls.Add(this.CfdEditBox);
			this.GroutLayerGroupBox.Controls.Add(this.fckgEditBox);
			this.GroutLayerGroupBox.Controls.Add(this.FrictionCoeffLabel);
			this.GroutLayerGroupBox.Controls.Add(this.CharacteristicResistanceLabel);
			componentResourceManager.ApplyResources(this.GroutLayerGroupBox, "GroutLayerGroupBox");
			this.GroutLayerGroupBox.Name = "GroutLayerGroupBox";
			this.GroutLayerGroupBox.TabStop = false;
			this.CfdIndexLabel.IndexCoeff = 0.9;
			this.CfdIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.CfdIndexLabel, "CfdIndexLabel");
			this.CfdIndexLabel.Name = "CfdIndexLabel";
			this.fckgIndexLabel.IndexCoeff = 0.9;
			this.fckgIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.fckgIndexLabel, "fckgIndexLabel");
			this.fckgIndexLabel.Name = "fckgIndexLabel";
			this.CfdEditBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.CfdEditBox.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.CfdEditBox.Complex = false;
			this.CfdEditBox.ComplexSpaceSeparator = false;
			this.CfdEditBox.ComplexUnitOnEnd = false;
			this.CfdEditBox.CorrectValue = "";
			this.CfdEditBox.DataType = global::Autodesk.REX.Controls.Common.EControlType.ANGLE;
			this.CfdEditBox.Epsilon = 0.0;
			this.CfdEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.CfdEditBox, "CfdEditBox");
			this.CfdEditBox.MaxTokens = 0;
			this.CfdEditBox.MinTokens = 0;
			this.CfdEditBox.Name = "CfdEditBox";
			this.CfdEditBox.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.LEAVE;
			this.CfdEditBox.OriginalTextOnEnter = true;
			this.CfdEditBox.RangeMax = 0.0;
			this.CfdEditBox.RangeMin = 0.0;
			this.CfdEditBox.RememberCorrect = true;
			this.CfdEditBox.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.CfdEditBox.RoundingIncrement = 1E-08;
			this.CfdEditBox.Separator = ".";
			this.fckgEditBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.fckgEditBox.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.fckgEditBox.Complex = false;
			this.fckgEditBox.ComplexSpaceSeparator = false;
			this.fckgEditBox.ComplexUnitOnEnd = false;
			this.fckgEditBox.CorrectValue = "";
			this.fckgEditBox.DataType = global::Autodesk.REX.Controls.Common.EControlType.ANGLE;
			this.fckgEditBox.Epsilon = 0.0;
			this.fckgEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.fckgEditBox, "fckgEditBox");
			this.fckgEditBox.MaxTokens = 0;
			this.fckgEditBox.MinTokens = 0;
			this.fckgEditBox.Name = "fckgEditBox";
			this.fckgEditBox.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.LEAVE;
			this.fckgEditBox.OriginalTextOnEnter = true;
			this.fckgEditBox.RangeMax = 0.0;
			this.fckgEditBox.RangeMin = 0.0;
			this.fckgEditBox.RememberCorrect = true;
			this.fckgEditBox.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.fckgEditBox.RoundingIncrement = 1E-08;
			this.fckgEditBox.Separator = ".";
			componentResourceManager.ApplyResources(this.FrictionCoeffLabel, "FrictionCoeffLabel");
			this.FrictionCoeffLabel.Name = "FrictionCoeffLabel";
			componentResourceManager.ApplyResources(this.CharacteristicResistanceLabel, "CharacteristicResistanceLabel");
			this.CharacteristicResistanceLabel.Name = "CharacteristicResistanceLabel";
			this.anchorsGroupBox.Controls.Add(this.betaEditBox);
			this.anchorsGroupBox.Controls.Add(this.betaIndexLabel);
			this.anchorsGroupBox.Controls.Add(this.betaLabel);
			componentResourceManager.ApplyResources(this.anchorsGroupBox, "anchorsGroupBox");
			this.anchorsGroupBox.Name = "anchorsGroupBox";
			this.anchorsGroupBox.TabStop = false;
			this.betaEditBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.betaEditBox.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
			this.betaEditBox.Complex = false;
			this.betaEditBox.ComplexSpaceSeparator = false;
			this.betaEditBox.ComplexUnitOnEnd = false;
			this.betaEditBox.CorrectValue = "";
			this.betaEditBox.DataType = global::Autodesk.REX.Controls.Common.EControlType.ANGLE;
			this.betaEditBox.Epsilon = 0.0;
			this.betaEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.betaEditBox, "betaEditBox");
			this.betaEditBox.MaxTokens = 0;
			this.betaEditBox.MinTokens = 0;
			this.betaEditBox.Name = "betaEditBox";
			this.betaEditBox.OnDisableAction = global::Autodesk.REX.Controls.Common.EOnDisable.LEAVE;
			this.betaEditBox.OriginalTextOnEnter = true;
			this.betaEditBox.RangeMax = 0.0;
			this.betaEditBox.RangeMin = 0.0;
			this.betaEditBox.RememberCorrect = true;
			this.betaEditBox.RoundingFractional = global::Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.betaEditBox.RoundingIncrement = 1E-08;
			this.betaEditBox.Separator = ".";
			this.betaIndexLabel.IndexCoeff = 0.9;
			this.betaIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(this.betaIndexLabel, "betaIndexLabel");
			this.betaIndexLabel.Name = "betaIndexLabel";
			componentResourceManager.ApplyResources(this.betaLabel, "betaLabel");
			this.betaLabel.Name = "betaLabel";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			base.Controls.Add(this.anchorsGroupBox);
			base.Controls.Add(this.GroutLayerGroupBox);
			base.Controls.Add(this.ConcreteTypeGroupBox);
			base.Controls.Add(this.FrameTypeGroupBox);
			base.Controls.Add(this.LcIndexLabel);
			base.Controls.Add(this.LcEditBox);
			base.Controls.Add(this.LengthLabel);
			base.Name = "UsrCtrlCodeParamsEC32";
			this.FrameTypeGroupBox.ResumeLayout(false);
			this.FrameTypeGroupBox.PerformLayout();
			this.ConcreteTypeGroupBox.ResumeLayout(false);
			this.ConcreteTypeGroupBox.PerformLayout();
			this.GroutLayerGroupBox.ResumeLayout(false);
			this.GroutLayerGroupBox.PerformLayout();
			this.anchorsGroupBox.ResumeLayout(false);
			this.anchorsGroupBox.PerformLayout();
			base.ResumeLayout(false);
			base.PerformLayout();
		}

		private global::System.ComponentModel.IContainer components;

		private global::System.Windows.Forms.Label LengthLabel;

		private global::Autodesk.REX.Controls.REXEditBox LcEditBox;

		private global::REX.Common.Engine.Controls.REXIndexLabel LcIndexLabel;

		private global::System.Windows.Forms.GroupBox FrameTypeGroupBox;

		private global::System.Windows.Forms.RadioButton NoSwayRadioButton;

		private global::System.Windows.Forms.RadioButton SwayRadioButton;

		private global::System.Windows.Forms.GroupBox ConcreteTypeGroupBox;

		private global::System.Windows.Forms.RadioButton NoCrackedRadioButton;

		private global::System.Windows.Forms.RadioButton CrackedRadioButton;

		private global::System.Windows.Forms.GroupBox GroutLayerGroupBox;

		private global::System.Windows.Forms.Label FrictionCoeffLabel;

		private global::System.Windows.Forms.Label CharacteristicResistanceLabel;

		private global::REX.Common.Engine.Controls.REXIndexLabel CfdIndexLabel;

		private global::REX.Common.Engine.Controls.REXIndexLabel fckgIndexLabel;

		private global::Autodesk.REX.Controls.REXEditBox CfdEditBox;

		private global::Autodesk.REX.Controls.REXEditBox fckgEditBox;

		private global::System.Windows.Forms.GroupBox anchorsGroupBox;

		private global::System.Windows.Forms.Label betaLabel;

		private global::REX.Common.Engine.Controls.REXIndexLabel betaIndexLabel;

		private global::Autodesk.REX.Controls.REXEditBox betaEditBox;
	}
}
