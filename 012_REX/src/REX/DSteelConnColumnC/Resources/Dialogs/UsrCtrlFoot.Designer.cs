using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
	public partial class UsrCtrlFoot
	{
		#region Construction and destruction

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlFoot));
			this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
			this.FootTypeImageList = new System.Windows.Forms.ImageList(this.components);
			this.ReinforcementGroupBox = new System.Windows.Forms.GroupBox();
			this.a1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.a1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.CoverLabel = new System.Windows.Forms.Label();
			this.DimensionsGroupBox = new System.Windows.Forms.GroupBox();
			this.Height1Label = new System.Windows.Forms.Label();
			this.Height2Label = new System.Windows.Forms.Label();
			this.h2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.h2EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.h1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.h1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.oyIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.ozIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.o2EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.o1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.Width2Label = new System.Windows.Forms.Label();
			this.b2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.Length2Label = new System.Windows.Forms.Label();
			this.Width1Label = new System.Windows.Forms.Label();
			this.b2EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.l2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.b1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.l1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.HIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.BIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.LIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.l2EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.b1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.l1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.HEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.BEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.LEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.Length1Label = new System.Windows.Forms.Label();
			this.HeightLabel = new System.Windows.Forms.Label();
			this.WidthLabel = new System.Windows.Forms.Label();
			this.LengthLabel = new System.Windows.Forms.Label();
			this.concretesCombo = new System.Windows.Forms.ComboBox();
			this.ConcreteLabel = new System.Windows.Forms.Label();
			this.TypeComboBoxImage = new TypeComboBox();
			this.TypeLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.ReinforcementGroupBox.SuspendLayout();
			this.DimensionsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox
			// 
			this.pictureBox.BackColor = System.Drawing.Color.White;
			this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			// 
			// FootTypeImageList
			// 
			this.FootTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.FootTypeImageList, "FootTypeImageList");
			this.FootTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// ReinforcementGroupBox
			// 
			this.ReinforcementGroupBox.Controls.Add(this.a1EditBox);
			this.ReinforcementGroupBox.Controls.Add(this.a1IndexLabel);
			this.ReinforcementGroupBox.Controls.Add(this.CoverLabel);
			this.ReinforcementGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.ReinforcementGroupBox, "ReinforcementGroupBox");
			this.ReinforcementGroupBox.Name = "ReinforcementGroupBox";
			this.ReinforcementGroupBox.TabStop = false;
			// 
			// a1EditBox
			// 
			this.a1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.a1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.a1EditBox.Complex = false;
			this.a1EditBox.ComplexSeparator = ",";
			this.a1EditBox.ComplexSpaceSeparator = false;
			this.a1EditBox.ComplexUnitOnEnd = false;
			this.a1EditBox.CorrectValue = "";
			this.a1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.a1EditBox.Epsilon = 0D;
			this.a1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.a1EditBox, "a1EditBox");
			this.a1EditBox.MaxTokens = 0;
			this.a1EditBox.MinTokens = 0;
			this.a1EditBox.Name = "a1EditBox";
			this.a1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.a1EditBox.OriginalTextOnEnter = true;
			this.a1EditBox.RangeMax = 0D;
			this.a1EditBox.RangeMin = 0D;
			this.a1EditBox.RememberCorrect = true;
			this.a1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.a1EditBox.RoundingIncrement = 1E-08D;
			this.a1EditBox.Separator = ".";
			// 
			// a1IndexLabel
			// 
			this.a1IndexLabel.IndexCoeff = 0.9D;
			this.a1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.a1IndexLabel, "a1IndexLabel");
			this.a1IndexLabel.Name = "a1IndexLabel";
			// 
			// CoverLabel
			// 
			resources.ApplyResources(this.CoverLabel, "CoverLabel");
			this.CoverLabel.Name = "CoverLabel";
			// 
			// DimensionsGroupBox
			// 
			this.DimensionsGroupBox.Controls.Add(this.Height1Label);
			this.DimensionsGroupBox.Controls.Add(this.Height2Label);
			this.DimensionsGroupBox.Controls.Add(this.h2IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.h2EditBox);
			this.DimensionsGroupBox.Controls.Add(this.h1IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.h1EditBox);
			this.DimensionsGroupBox.Controls.Add(this.label1);
			this.DimensionsGroupBox.Controls.Add(this.label8);
			this.DimensionsGroupBox.Controls.Add(this.oyIndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.ozIndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.o2EditBox);
			this.DimensionsGroupBox.Controls.Add(this.o1EditBox);
			this.DimensionsGroupBox.Controls.Add(this.Width2Label);
			this.DimensionsGroupBox.Controls.Add(this.b2IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.Length2Label);
			this.DimensionsGroupBox.Controls.Add(this.Width1Label);
			this.DimensionsGroupBox.Controls.Add(this.b2EditBox);
			this.DimensionsGroupBox.Controls.Add(this.l2IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.b1IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.l1IndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.HIndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.BIndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.LIndexLabel);
			this.DimensionsGroupBox.Controls.Add(this.l2EditBox);
			this.DimensionsGroupBox.Controls.Add(this.b1EditBox);
			this.DimensionsGroupBox.Controls.Add(this.l1EditBox);
			this.DimensionsGroupBox.Controls.Add(this.HEditBox);
			this.DimensionsGroupBox.Controls.Add(this.BEditBox);
			this.DimensionsGroupBox.Controls.Add(this.LEditBox);
			this.DimensionsGroupBox.Controls.Add(this.Length1Label);
			this.DimensionsGroupBox.Controls.Add(this.HeightLabel);
			this.DimensionsGroupBox.Controls.Add(this.WidthLabel);
			this.DimensionsGroupBox.Controls.Add(this.LengthLabel);
			this.DimensionsGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.DimensionsGroupBox, "DimensionsGroupBox");
			this.DimensionsGroupBox.Name = "DimensionsGroupBox";
			this.DimensionsGroupBox.TabStop = false;
			// 
			// Height1Label
			// 
			resources.ApplyResources(this.Height1Label, "Height1Label");
			this.Height1Label.Name = "Height1Label";
			// 
			// Height2Label
			// 
			resources.ApplyResources(this.Height2Label, "Height2Label");
			this.Height2Label.Name = "Height2Label";
			// 
			// h2IndexLabel
			// 
			this.h2IndexLabel.IndexCoeff = 0.9D;
			this.h2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.h2IndexLabel, "h2IndexLabel");
			this.h2IndexLabel.Name = "h2IndexLabel";
			// 
			// h2EditBox
			// 
			this.h2EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.h2EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.h2EditBox.Complex = false;
			this.h2EditBox.ComplexSeparator = ",";
			this.h2EditBox.ComplexSpaceSeparator = false;
			this.h2EditBox.ComplexUnitOnEnd = false;
			this.h2EditBox.CorrectValue = "";
			this.h2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.h2EditBox.Epsilon = 0D;
			this.h2EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.h2EditBox, "h2EditBox");
			this.h2EditBox.MaxTokens = 0;
			this.h2EditBox.MinTokens = 0;
			this.h2EditBox.Name = "h2EditBox";
			this.h2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.h2EditBox.OriginalTextOnEnter = true;
			this.h2EditBox.RangeMax = 0D;
			this.h2EditBox.RangeMin = 0D;
			this.h2EditBox.RememberCorrect = true;
			this.h2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.h2EditBox.RoundingIncrement = 1E-08D;
			this.h2EditBox.Separator = ".";
			// 
			// h1IndexLabel
			// 
			this.h1IndexLabel.IndexCoeff = 0.9D;
			this.h1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.h1IndexLabel, "h1IndexLabel");
			this.h1IndexLabel.Name = "h1IndexLabel";
			// 
			// h1EditBox
			// 
			this.h1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.h1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.h1EditBox.Complex = false;
			this.h1EditBox.ComplexSeparator = ",";
			this.h1EditBox.ComplexSpaceSeparator = false;
			this.h1EditBox.ComplexUnitOnEnd = false;
			this.h1EditBox.CorrectValue = "";
			this.h1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.h1EditBox.Epsilon = 0D;
			this.h1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.h1EditBox, "h1EditBox");
			this.h1EditBox.MaxTokens = 0;
			this.h1EditBox.MinTokens = 0;
			this.h1EditBox.Name = "h1EditBox";
			this.h1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.h1EditBox.OriginalTextOnEnter = true;
			this.h1EditBox.RangeMax = 0D;
			this.h1EditBox.RangeMin = 0D;
			this.h1EditBox.RememberCorrect = true;
			this.h1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.h1EditBox.RoundingIncrement = 1E-08D;
			this.h1EditBox.Separator = ".";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label8
			// 
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			// 
			// oyIndexLabel
			// 
			this.oyIndexLabel.IndexCoeff = 0.9D;
			this.oyIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.oyIndexLabel, "oyIndexLabel");
			this.oyIndexLabel.Name = "oyIndexLabel";
			// 
			// ozIndexLabel
			// 
			this.ozIndexLabel.IndexCoeff = 0.9D;
			this.ozIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.ozIndexLabel, "ozIndexLabel");
			this.ozIndexLabel.Name = "ozIndexLabel";
			// 
			// o2EditBox
			// 
			this.o2EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.o2EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.o2EditBox.Complex = false;
			this.o2EditBox.ComplexSeparator = ",";
			this.o2EditBox.ComplexSpaceSeparator = false;
			this.o2EditBox.ComplexUnitOnEnd = false;
			this.o2EditBox.CorrectValue = "";
			this.o2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.o2EditBox.Epsilon = 0D;
			this.o2EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.o2EditBox, "o2EditBox");
			this.o2EditBox.MaxTokens = 0;
			this.o2EditBox.MinTokens = 0;
			this.o2EditBox.Name = "o2EditBox";
			this.o2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.o2EditBox.OriginalTextOnEnter = true;
			this.o2EditBox.RangeMax = 0D;
			this.o2EditBox.RangeMin = 0D;
			this.o2EditBox.RememberCorrect = true;
			this.o2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.o2EditBox.RoundingIncrement = 1E-08D;
			this.o2EditBox.Separator = ".";
			// 
			// o1EditBox
			// 
			this.o1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.o1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.o1EditBox.Complex = false;
			this.o1EditBox.ComplexSeparator = ",";
			this.o1EditBox.ComplexSpaceSeparator = false;
			this.o1EditBox.ComplexUnitOnEnd = false;
			this.o1EditBox.CorrectValue = "";
			this.o1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.o1EditBox.Epsilon = 0D;
			this.o1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.o1EditBox, "o1EditBox");
			this.o1EditBox.MaxTokens = 0;
			this.o1EditBox.MinTokens = 0;
			this.o1EditBox.Name = "o1EditBox";
			this.o1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.o1EditBox.OriginalTextOnEnter = true;
			this.o1EditBox.RangeMax = 0D;
			this.o1EditBox.RangeMin = 0D;
			this.o1EditBox.RememberCorrect = true;
			this.o1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.o1EditBox.RoundingIncrement = 1E-08D;
			this.o1EditBox.Separator = ".";
			// 
			// Width2Label
			// 
			resources.ApplyResources(this.Width2Label, "Width2Label");
			this.Width2Label.Name = "Width2Label";
			// 
			// b2IndexLabel
			// 
			this.b2IndexLabel.IndexCoeff = 0.9D;
			this.b2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.b2IndexLabel, "b2IndexLabel");
			this.b2IndexLabel.Name = "b2IndexLabel";
			// 
			// Length2Label
			// 
			resources.ApplyResources(this.Length2Label, "Length2Label");
			this.Length2Label.Name = "Length2Label";
			// 
			// Width1Label
			// 
			resources.ApplyResources(this.Width1Label, "Width1Label");
			this.Width1Label.Name = "Width1Label";
			// 
			// b2EditBox
			// 
			this.b2EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.b2EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.b2EditBox.Complex = false;
			this.b2EditBox.ComplexSeparator = ",";
			this.b2EditBox.ComplexSpaceSeparator = false;
			this.b2EditBox.ComplexUnitOnEnd = false;
			this.b2EditBox.CorrectValue = "";
			this.b2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.b2EditBox.Epsilon = 0D;
			this.b2EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.b2EditBox, "b2EditBox");
			this.b2EditBox.MaxTokens = 0;
			this.b2EditBox.MinTokens = 0;
			this.b2EditBox.Name = "b2EditBox";
			this.b2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.b2EditBox.OriginalTextOnEnter = true;
			this.b2EditBox.RangeMax = 0D;
			this.b2EditBox.RangeMin = 0D;
			this.b2EditBox.RememberCorrect = true;
			this.b2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.b2EditBox.RoundingIncrement = 1E-08D;
			this.b2EditBox.Separator = ".";
			// 
			// l2IndexLabel
			// 
			this.l2IndexLabel.IndexCoeff = 0.9D;
			this.l2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.l2IndexLabel, "l2IndexLabel");
			this.l2IndexLabel.Name = "l2IndexLabel";
			// 
			// b1IndexLabel
			// 
			this.b1IndexLabel.IndexCoeff = 0.9D;
			this.b1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.b1IndexLabel, "b1IndexLabel");
			this.b1IndexLabel.Name = "b1IndexLabel";
			// 
			// l1IndexLabel
			// 
			this.l1IndexLabel.IndexCoeff = 0.9D;
			this.l1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.l1IndexLabel, "l1IndexLabel");
			this.l1IndexLabel.Name = "l1IndexLabel";
			// 
			// HIndexLabel
			// 
			this.HIndexLabel.IndexCoeff = 0.9D;
			this.HIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.HIndexLabel, "HIndexLabel");
			this.HIndexLabel.Name = "HIndexLabel";
			// 
			// BIndexLabel
			// 
			this.BIndexLabel.IndexCoeff = 0.9D;
			this.BIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.BIndexLabel, "BIndexLabel");
			this.BIndexLabel.Name = "BIndexLabel";
			// 
			// LIndexLabel
			// 
			this.LIndexLabel.IndexCoeff = 0.9D;
			this.LIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.LIndexLabel, "LIndexLabel");
			this.LIndexLabel.Name = "LIndexLabel";
			// 
			// l2EditBox
			// 
			this.l2EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.l2EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.l2EditBox.Complex = false;
			this.l2EditBox.ComplexSeparator = ",";
			this.l2EditBox.ComplexSpaceSeparator = false;
			this.l2EditBox.ComplexUnitOnEnd = false;
			this.l2EditBox.CorrectValue = "";
			this.l2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.l2EditBox.Epsilon = 0D;
			this.l2EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.l2EditBox, "l2EditBox");
			this.l2EditBox.MaxTokens = 0;
			this.l2EditBox.MinTokens = 0;
			this.l2EditBox.Name = "l2EditBox";
			this.l2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.l2EditBox.OriginalTextOnEnter = true;
			this.l2EditBox.RangeMax = 0D;
			this.l2EditBox.RangeMin = 0D;
			this.l2EditBox.RememberCorrect = true;
			this.l2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.l2EditBox.RoundingIncrement = 1E-08D;
			this.l2EditBox.Separator = ".";
			// 
			// b1EditBox
			// 
			this.b1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.b1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.b1EditBox.Complex = false;
			this.b1EditBox.ComplexSeparator = ",";
			this.b1EditBox.ComplexSpaceSeparator = false;
			this.b1EditBox.ComplexUnitOnEnd = false;
			this.b1EditBox.CorrectValue = "";
			this.b1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.b1EditBox.Epsilon = 0D;
			this.b1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.b1EditBox, "b1EditBox");
			this.b1EditBox.MaxTokens = 0;
			this.b1EditBox.MinTokens = 0;
			this.b1EditBox.Name = "b1EditBox";
			this.b1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.b1EditBox.OriginalTextOnEnter = true;
			this.b1EditBox.RangeMax = 0D;
			this.b1EditBox.RangeMin = 0D;
			this.b1EditBox.RememberCorrect = true;
			this.b1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.b1EditBox.RoundingIncrement = 1E-08D;
			this.b1EditBox.Separator = ".";
			// 
			// l1EditBox
			// 
			this.l1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.l1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.l1EditBox.Complex = false;
			this.l1EditBox.ComplexSeparator = ",";
			this.l1EditBox.ComplexSpaceSeparator = false;
			this.l1EditBox.ComplexUnitOnEnd = false;
			this.l1EditBox.CorrectValue = "";
			this.l1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.l1EditBox.Epsilon = 0D;
			this.l1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.l1EditBox, "l1EditBox");
			this.l1EditBox.MaxTokens = 0;
			this.l1EditBox.MinTokens = 0;
			this.l1EditBox.Name = "l1EditBox";
			this.l1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.l1EditBox.OriginalTextOnEnter = true;
			this.l1EditBox.RangeMax = 0D;
			this.l1EditBox.RangeMin = 0D;
			this.l1EditBox.RememberCorrect = true;
			this.l1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.l1EditBox.RoundingIncrement = 1E-08D;
			this.l1EditBox.Separator = ".";
			// 
			// HEditBox
			// 
			this.HEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.HEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.HEditBox.Complex = false;
			this.HEditBox.ComplexSeparator = ",";
			this.HEditBox.ComplexSpaceSeparator = false;
			this.HEditBox.ComplexUnitOnEnd = false;
			this.HEditBox.CorrectValue = "";
			this.HEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.HEditBox.Epsilon = 0D;
			this.HEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.HEditBox, "HEditBox");
			this.HEditBox.MaxTokens = 0;
			this.HEditBox.MinTokens = 0;
			this.HEditBox.Name = "HEditBox";
			this.HEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.HEditBox.OriginalTextOnEnter = true;
			this.HEditBox.RangeMax = 0D;
			this.HEditBox.RangeMin = 0D;
			this.HEditBox.RememberCorrect = true;
			this.HEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.HEditBox.RoundingIncrement = 1E-08D;
			this.HEditBox.Separator = ".";
			// 
			// BEditBox
			// 
			this.BEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.BEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.BEditBox.Complex = false;
			this.BEditBox.ComplexSeparator = ",";
			this.BEditBox.ComplexSpaceSeparator = false;
			this.BEditBox.ComplexUnitOnEnd = false;
			this.BEditBox.CorrectValue = "";
			this.BEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.BEditBox.Epsilon = 0D;
			this.BEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.BEditBox, "BEditBox");
			this.BEditBox.MaxTokens = 0;
			this.BEditBox.MinTokens = 0;
			this.BEditBox.Name = "BEditBox";
			this.BEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.BEditBox.OriginalTextOnEnter = true;
			this.BEditBox.RangeMax = 0D;
			this.BEditBox.RangeMin = 0D;
			this.BEditBox.RememberCorrect = true;
			this.BEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.BEditBox.RoundingIncrement = 1E-08D;
			this.BEditBox.Separator = ".";
			// 
			// LEditBox
			// 
			this.LEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.LEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.LEditBox.Complex = false;
			this.LEditBox.ComplexSeparator = ",";
			this.LEditBox.ComplexSpaceSeparator = false;
			this.LEditBox.ComplexUnitOnEnd = false;
			this.LEditBox.CorrectValue = "";
			this.LEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.CTRL_DISTANCE;
			this.LEditBox.Epsilon = 0D;
			this.LEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.LEditBox, "LEditBox");
			this.LEditBox.MaxTokens = 0;
			this.LEditBox.MinTokens = 0;
			this.LEditBox.Name = "LEditBox";
			this.LEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
			this.LEditBox.OriginalTextOnEnter = true;
			this.LEditBox.RangeMax = 0D;
			this.LEditBox.RangeMin = 0D;
			this.LEditBox.RememberCorrect = true;
			this.LEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Inch16;
			this.LEditBox.RoundingIncrement = 1E-08D;
			this.LEditBox.Separator = ".";
			// 
			// Length1Label
			// 
			resources.ApplyResources(this.Length1Label, "Length1Label");
			this.Length1Label.Name = "Length1Label";
			// 
			// HeightLabel
			// 
			resources.ApplyResources(this.HeightLabel, "HeightLabel");
			this.HeightLabel.Name = "HeightLabel";
			// 
			// WidthLabel
			// 
			resources.ApplyResources(this.WidthLabel, "WidthLabel");
			this.WidthLabel.Name = "WidthLabel";
			// 
			// LengthLabel
			// 
			resources.ApplyResources(this.LengthLabel, "LengthLabel");
			this.LengthLabel.Name = "LengthLabel";
			// 
			// concretesCombo
			// 
			this.concretesCombo.FormattingEnabled = true;
			resources.ApplyResources(this.concretesCombo, "concretesCombo");
			this.concretesCombo.Name = "concretesCombo";
			// 
			// ConcreteLabel
			// 
			resources.ApplyResources(this.ConcreteLabel, "ConcreteLabel");
			this.ConcreteLabel.Name = "ConcreteLabel";
			// 
			// TypeComboBoxImage
			// 
			this.TypeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.TypeComboBoxImage.DropDownHeight = 200;
			this.TypeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.TypeComboBoxImage.DropDownWidth = 37;
			resources.ApplyResources(this.TypeComboBoxImage, "TypeComboBoxImage");
			this.TypeComboBoxImage.FormattingEnabled = true;
			this.TypeComboBoxImage.Name = "TypeComboBoxImage";
			this.TypeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.TypeComboBoxImage_SelectedIndexChanged);
			// 
			// TypeLabel
			// 
			resources.ApplyResources(this.TypeLabel, "TypeLabel");
			this.TypeLabel.Name = "TypeLabel";
			// 
			// UsrCtrlFoot
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.concretesCombo);
			this.Controls.Add(this.ConcreteLabel);
			this.Controls.Add(this.TypeComboBoxImage);
			this.Controls.Add(this.TypeLabel);
			this.Controls.Add(this.DimensionsGroupBox);
			this.Controls.Add(this.ReinforcementGroupBox);
			this.Controls.Add(this.pictureBox);
			this.Name = "UsrCtrlFoot";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.ReinforcementGroupBox.ResumeLayout(false);
			this.ReinforcementGroupBox.PerformLayout();
			this.DimensionsGroupBox.ResumeLayout(false);
			this.DimensionsGroupBox.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.ComponentModel.IContainer components;
		private Autodesk.REX.Controls.REXPictureBox pictureBox;
		private System.Windows.Forms.ImageList FootTypeImageList;
		private System.Windows.Forms.GroupBox ReinforcementGroupBox;
		private Autodesk.REX.Controls.REXEditBox a1EditBox;
		private REX.Common.Engine.Controls.REXIndexLabel a1IndexLabel;
		private System.Windows.Forms.Label CoverLabel;
		private System.Windows.Forms.GroupBox DimensionsGroupBox;
		private REX.Common.Engine.Controls.REXIndexLabel h2IndexLabel;
		private Autodesk.REX.Controls.REXEditBox h2EditBox;
		private REX.Common.Engine.Controls.REXIndexLabel h1IndexLabel;
		private Autodesk.REX.Controls.REXEditBox h1EditBox;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label8;
		private REX.Common.Engine.Controls.REXIndexLabel oyIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel ozIndexLabel;
		private Autodesk.REX.Controls.REXEditBox o2EditBox;
		private Autodesk.REX.Controls.REXEditBox o1EditBox;
		private System.Windows.Forms.Label Width2Label;
		private REX.Common.Engine.Controls.REXIndexLabel b2IndexLabel;
		private System.Windows.Forms.Label Length2Label;
		private System.Windows.Forms.Label Width1Label;
		private Autodesk.REX.Controls.REXEditBox b2EditBox;
		private REX.Common.Engine.Controls.REXIndexLabel l2IndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel b1IndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel l1IndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel HIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel BIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel LIndexLabel;
		private Autodesk.REX.Controls.REXEditBox l2EditBox;
		private Autodesk.REX.Controls.REXEditBox b1EditBox;
		private Autodesk.REX.Controls.REXEditBox l1EditBox;
		private Autodesk.REX.Controls.REXEditBox HEditBox;
		private Autodesk.REX.Controls.REXEditBox BEditBox;
		private Autodesk.REX.Controls.REXEditBox LEditBox;
		private System.Windows.Forms.Label Length1Label;
		private System.Windows.Forms.Label HeightLabel;
		private System.Windows.Forms.Label WidthLabel;
		private System.Windows.Forms.Label LengthLabel;
		private System.Windows.Forms.ComboBox concretesCombo;
		private System.Windows.Forms.Label ConcreteLabel;
		private TypeComboBox TypeComboBoxImage;
		private System.Windows.Forms.Label TypeLabel;
		private System.Windows.Forms.Label Height1Label;
		private System.Windows.Forms.Label Height2Label;
	}
}
