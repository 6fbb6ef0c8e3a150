/*
 * Builds a weld-size input page: nine numeric edit boxes in three group boxes, plus a picture box
 * that shows a layered sketch of the current joint. SetDialog_Common loads the stored values from
 * ThisData.Welds into the boxes through DFM, refreshes which boxes are enabled and redraws the
 * sketch. SetData_Common reads the boxes back into ThisData.Welds in base units. The enable rules
 * depend only on the stiffener and bracket settings in ThisData, and they run again each time the
 * control becomes visible. DrawConnectionImage picks resource bitmaps from the connection type,
 * the upper and lower bracket types, the bolted flag and the column web stiffeners, then stacks
 * them into one image.
 */
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ExtensionAccessor;
using LayoutSupport;
using ExtensionControls;
using REX.DSteelConnB2CEP;
using static REX.DSteelConnB2CEP.Data;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SteelConnection.Welds
{
	/// <summary>
	/// Every Update and image method except DrawConnectionImage reads base.ThisData without a null
	/// check, so ThisData must be set before they run.
	/// </summary>
	internal class UserControlWelds : ExtensionControlBase
	{
		/// <summary>
		/// Nothing in this class assigns it, so Dispose skips it while it stays null.
		/// </summary>
		private IContainer components = null;

		/// <summary>
		/// Holds the two plate weld boxes; UpdatePlateEnabled enables it only when the additional
		/// column web stiffener is a plate.
		/// </summary>
		private System.Windows.Forms.GroupBox WeldsPlateWebGroupBox;

		/// <summary>
		/// Holds the flange, web and stiffener weld boxes; only the stiffener box and its labels
		/// follow HorClmn.exist.
		/// </summary>
		private System.Windows.Forms.GroupBox WeldsBeamGroupBox;

		/// <summary>
		/// Shows the composed overlay bitmap as Image, drawn over a BackgroundImage chosen by
		/// connection type.
		/// </summary>
		private REXPictureBox pictureBox;

		/// <summary>
		/// First of five section weld boxes (web, stiffener, flange, vertical plate, horizontal
		/// plate) that share one setup: double values, rounding increment 0.01, comma separator and
		/// the UC_SectionDim tag.
		/// </summary>
		private REXEditBox webEdit;

		private Label webLabel;

		private REXEditBox stiffEdit;

		private Label stiffLabel;

		private REXEditBox flangeEdit;

		private Label flangeLabel;

		private REXEditBox verPlateEdit;

		private Label verPlateLabel;

		private REXEditBox horPlateEdit;

		private Label horPlateLabel;

		/// <summary>
		/// Enabled when either the upper or the lower part is a real bracket; a vstiff on both ends
		/// leaves it disabled.
		/// </summary>
		private GroupBox WeldsBracketsGroupBox;

		private REX.Common.Engine.Controls.REXIndexLabel ap2IndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel ap1IndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel asIndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel awIndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel afIndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel awlIndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel aflIndexLabel;

		/// <summary>
		/// The four bracket weld boxes differ from the five section boxes: rounding increment
		/// 1E-08, dot separator, null CorrectValue and no tag.
		/// </summary>
		private REXEditBox afuTextBox;

		private REXEditBox awuTextBox;

		private Label BracketWebUpLabel;

		private Label BracketFlangeUpLabel;

		private Label BracketWebLowLabel;

		private Label BracketFlangeLowLabel;

		private REXEditBox awlTextBox;

		private REXEditBox aflTextBox;

		private REX.Common.Engine.Controls.REXIndexLabel awuIndexLabel;

		private REX.Common.Engine.Controls.REXIndexLabel afuIndexLabel;

		/// <summary>
		/// InitializeComponent must run first, because every control field stays null until it is
		/// created there, and the later setup refers to those fields.
		/// </summary>
		public UserControlWelds(REX.Common.REXExtension Ext) : base(Ext)
		{
			this.InitializeComponent();
			this.InitializeControl();
		}

		/// <summary>
		/// Releases the designer container only on explicit disposal, then lets the base class
		/// dispose the child controls.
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
		/// Creates every control, applies localized properties from the class resources, nests the
		/// boxes into their group boxes and wires VisibleChanged. Layout is suspended on the three
		/// groups and on the control while properties are set, then resumed at the end, so
		/// positions are computed once. Every edit box starts LightCoral with EOnDisable.Black;
		/// UpdatePlateEnabled and UpdateStiffenerEnabled switch their boxes to Clear while they are
		/// disabled.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UserControlWelds));
			this.pictureBox = new REXPictureBox();
			this.webEdit = new REXEditBox();
			this.webLabel = new Label();
			this.stiffEdit = new REXEditBox();
			this.stiffLabel = new Label();
			this.flangeEdit = new REXEditBox();
			this.flangeLabel = new Label();
			this.verPlateEdit = new REXEditBox();
			this.verPlateLabel = new Label();
			this.horPlateEdit = new REXEditBox();
			this.horPlateLabel = new Label();
			this.WeldsPlateWebGroupBox = new System.Windows.Forms.GroupBox();
			this.ap2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.ap1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.WeldsBeamGroupBox = new System.Windows.Forms.GroupBox();
			this.asIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.awIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.afIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.WeldsBracketsGroupBox = new GroupBox();
			this.awlIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.aflIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.BracketWebLowLabel = new Label();
			this.BracketFlangeLowLabel = new Label();
			this.awlTextBox = new REXEditBox();
			this.aflTextBox = new REXEditBox();
			this.awuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.afuIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.afuTextBox = new REXEditBox();
			this.awuTextBox = new REXEditBox();
			this.BracketWebUpLabel = new Label();
			this.BracketFlangeUpLabel = new Label();
			((ISupportInitialize)this.pictureBox).BeginInit();
			this.WeldsPlateWebGroupBox.SuspendLayout();
			this.WeldsBeamGroupBox.SuspendLayout();
			this.WeldsBracketsGroupBox.SuspendLayout();
			base.SuspendLayout();
			this.pictureBox.BackColor = Color.White;
			resources.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.BorderStyle = BorderStyle.FixedSingle;
			this.pictureBox.InitialImage = null;
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			this.webEdit.BackColor = Color.LightCoral;
			this.webEdit.ColorBackgroundDisabled = SystemColors.Control;
			this.webEdit.ColorBackgroundStandard = SystemColors.Window;
			this.webEdit.Complex = false;
			this.webEdit.ComplexSeparator = "\u00A0";
			this.webEdit.ComplexSpaceSeparator = false;
			this.webEdit.ComplexUnitOnEnd = false;
			this.webEdit.CorrectValue = "";
			this.webEdit.DataType = EControlType.Double;
			this.webEdit.Epsilon = 0.0;
			this.webEdit.InvalidCharacters = "";
			resources.ApplyResources(this.webEdit, "webEdit");
			this.webEdit.MaxTokens = 0;
			this.webEdit.MinTokens = 0;
			this.webEdit.Name = "webEdit";
			this.webEdit.OnDisableAction = EOnDisable.Black;
			this.webEdit.OriginalTextOnEnter = true;
			this.webEdit.RangeMax = 0.0;
			this.webEdit.RangeMin = 0.0;
			this.webEdit.RememberCorrect = true;
			this.webEdit.RoundingFractional = EFractialRound.Full;
			this.webEdit.RoundingIncrement = 0.01;
			this.webEdit.Separator = ",";
			this.webEdit.Tag = "UC_SectionDim";
			resources.ApplyResources(this.webLabel, "webLabel");
			this.webLabel.Name = "webLabel";
			this.stiffEdit.BackColor = Color.LightCoral;
			this.stiffEdit.ColorBackgroundDisabled = SystemColors.Control;
			this.stiffEdit.ColorBackgroundStandard = SystemColors.Window;
			this.stiffEdit.Complex = false;
			this.stiffEdit.ComplexSeparator = "\u00A0";
			this.stiffEdit.ComplexSpaceSeparator = false;
			this.stiffEdit.ComplexUnitOnEnd = false;
			this.stiffEdit.CorrectValue = "";
			this.stiffEdit.DataType = EControlType.Double;
			this.stiffEdit.Epsilon = 0.0;
			this.stiffEdit.InvalidCharacters = "";
			resources.ApplyResources(this.stiffEdit, "stiffEdit");
			this.stiffEdit.MaxTokens = 0;
			this.stiffEdit.MinTokens = 0;
			this.stiffEdit.Name = "stiffEdit";
			this.stiffEdit.OnDisableAction = EOnDisable.Black;
			this.stiffEdit.OriginalTextOnEnter = true;
			this.stiffEdit.RangeMax = 0.0;
			this.stiffEdit.RangeMin = 0.0;
			this.stiffEdit.RememberCorrect = true;
			this.stiffEdit.RoundingFractional = EFractialRound.Full;
			this.stiffEdit.RoundingIncrement = 0.01;
			this.stiffEdit.Separator = ",";
			this.stiffEdit.Tag = "UC_SectionDim";
			resources.ApplyResources(this.stiffLabel, "stiffLabel");
			this.stiffLabel.Name = "stiffLabel";
			this.flangeEdit.BackColor = Color.LightCoral;
			this.flangeEdit.ColorBackgroundDisabled = SystemColors.Control;
			this.flangeEdit.ColorBackgroundStandard = SystemColors.Window;
			this.flangeEdit.Complex = false;
			this.flangeEdit.ComplexSeparator = "\u00A0";
			this.flangeEdit.ComplexSpaceSeparator = false;
			this.flangeEdit.ComplexUnitOnEnd = false;
			this.flangeEdit.CorrectValue = "";
			this.flangeEdit.DataType = EControlType.Double;
			this.flangeEdit.Epsilon = 0.0;
			this.flangeEdit.InvalidCharacters = "";
			resources.ApplyResources(this.flangeEdit, "flangeEdit");
			this.flangeEdit.MaxTokens = 0;
			this.flangeEdit.MinTokens = 0;
			this.flangeEdit.Name = "flangeEdit";
			this.flangeEdit.OnDisableAction = EOnDisable.Black;
			this.flangeEdit.OriginalTextOnEnter = true;
			this.flangeEdit.RangeMax = 0.0;
			this.flangeEdit.RangeMin = 0.0;
			this.flangeEdit.RememberCorrect = true;
			this.flangeEdit.RoundingFractional = EFractialRound.Full;
			this.flangeEdit.RoundingIncrement = 0.01;
			this.flangeEdit.Separator = ",";
			this.flangeEdit.Tag = "UC_SectionDim";
			resources.ApplyResources(this.flangeLabel, "flangeLabel");
			this.flangeLabel.Name = "flangeLabel";
			this.verPlateEdit.BackColor = Color.LightCoral;
			this.verPlateEdit.ColorBackgroundDisabled = SystemColors.Control;
			this.verPlateEdit.ColorBackgroundStandard = SystemColors.Window;
			this.verPlateEdit.Complex = false;
			this.verPlateEdit.ComplexSeparator = "\u00A0";
			this.verPlateEdit.ComplexSpaceSeparator = false;
			this.verPlateEdit.ComplexUnitOnEnd = false;
			this.verPlateEdit.CorrectValue = "";
			this.verPlateEdit.DataType = EControlType.Double;
			this.verPlateEdit.Epsilon = 0.0;
			this.verPlateEdit.InvalidCharacters = "";
			resources.ApplyResources(this.verPlateEdit, "verPlateEdit");
			this.verPlateEdit.MaxTokens = 0;
			this.verPlateEdit.MinTokens = 0;
			this.verPlateEdit.Name = "verPlateEdit";
			this.verPlateEdit.OnDisableAction = EOnDisable.Black;
			this.verPlateEdit.OriginalTextOnEnter = true;
			this.verPlateEdit.RangeMax = 0.0;
			this.verPlateEdit.RangeMin = 0.0;
			this.verPlateEdit.RememberCorrect = true;
			this.verPlateEdit.RoundingFractional = EFractialRound.Full;
			this.verPlateEdit.RoundingIncrement = 0.01;
			this.verPlateEdit.Separator = ",";
			this.verPlateEdit.Tag = "UC_SectionDim";
			resources.ApplyResources(this.verPlateLabel, "verPlateLabel");
			this.verPlateLabel.Name = "verPlateLabel";
			this.horPlateEdit.BackColor = Color.LightCoral;
			this.horPlateEdit.ColorBackgroundDisabled = SystemColors.Control;
			this.horPlateEdit.ColorBackgroundStandard = SystemColors.Window;
			this.horPlateEdit.Complex = false;
			this.horPlateEdit.ComplexSeparator = "\u00A0";
			this.horPlateEdit.ComplexSpaceSeparator = false;
			this.horPlateEdit.ComplexUnitOnEnd = false;
			this.horPlateEdit.CorrectValue = "";
			this.horPlateEdit.DataType = EControlType.Double;
			this.horPlateEdit.Epsilon = 0.0;
			this.horPlateEdit.InvalidCharacters = "";
			resources.ApplyResources(this.horPlateEdit, "horPlateEdit");
			this.horPlateEdit.MaxTokens = 0;
			this.horPlateEdit.MinTokens = 0;
			this.horPlateEdit.Name = "horPlateEdit";
			this.horPlateEdit.OnDisableAction = EOnDisable.Black;
			this.horPlateEdit.OriginalTextOnEnter = true;
			this.horPlateEdit.RangeMax = 0.0;
			this.horPlateEdit.RangeMin = 0.0;
			this.horPlateEdit.RememberCorrect = true;
			this.horPlateEdit.RoundingFractional = EFractialRound.Full;
			this.horPlateEdit.RoundingIncrement = 0.01;
			this.horPlateEdit.Separator = ",";
			this.horPlateEdit.Tag = "UC_SectionDim";
			resources.ApplyResources(this.horPlateLabel, "horPlateLabel");
			this.horPlateLabel.Name = "horPlateLabel";
			this.WeldsPlateWebGroupBox.Controls.Add(this.ap2IndexLabel);
			this.WeldsPlateWebGroupBox.Controls.Add(this.ap1IndexLabel);
			this.WeldsPlateWebGroupBox.Controls.Add(this.horPlateEdit);
			this.WeldsPlateWebGroupBox.Controls.Add(this.verPlateEdit);
			this.WeldsPlateWebGroupBox.Controls.Add(this.horPlateLabel);
			this.WeldsPlateWebGroupBox.Controls.Add(this.verPlateLabel);
			this.WeldsPlateWebGroupBox.ForeColor = SystemColors.ControlText;
			resources.ApplyResources(this.WeldsPlateWebGroupBox, "WeldsPlateWebGroupBox");
			this.WeldsPlateWebGroupBox.Name = "WeldsPlateWebGroupBox";
			this.WeldsPlateWebGroupBox.TabStop = false;
			this.ap2IndexLabel.IndexCoeff = 0.9;
			this.ap2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.ap2IndexLabel, "ap2IndexLabel");
			this.ap2IndexLabel.Name = "ap2IndexLabel";
			this.ap1IndexLabel.IndexCoeff = 0.9;
			this.ap1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.ap1IndexLabel, "ap1IndexLabel");
			this.ap1IndexLabel.Name = "ap1IndexLabel";
			this.WeldsBeamGroupBox.Controls.Add(this.asIndexLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.awIndexLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.afIndexLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.flangeLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.webLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.webEdit);
			this.WeldsBeamGroupBox.Controls.Add(this.flangeEdit);
			this.WeldsBeamGroupBox.Controls.Add(this.stiffLabel);
			this.WeldsBeamGroupBox.Controls.Add(this.stiffEdit);
			this.WeldsBeamGroupBox.ForeColor = SystemColors.ControlText;
			resources.ApplyResources(this.WeldsBeamGroupBox, "WeldsBeamGroupBox");
			this.WeldsBeamGroupBox.Name = "WeldsBeamGroupBox";
			this.WeldsBeamGroupBox.TabStop = false;
			this.asIndexLabel.IndexCoeff = 0.9;
			this.asIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.asIndexLabel, "asIndexLabel");
			this.asIndexLabel.Name = "asIndexLabel";
			this.awIndexLabel.IndexCoeff = 0.9;
			this.awIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.awIndexLabel, "awIndexLabel");
			this.awIndexLabel.Name = "awIndexLabel";
			this.afIndexLabel.IndexCoeff = 0.9;
			this.afIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.afIndexLabel, "afIndexLabel");
			this.afIndexLabel.Name = "afIndexLabel";
			this.WeldsBracketsGroupBox.Controls.Add(this.awlIndexLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.aflIndexLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.BracketWebLowLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.BracketFlangeLowLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.awlTextBox);
			this.WeldsBracketsGroupBox.Controls.Add(this.aflTextBox);
			this.WeldsBracketsGroupBox.Controls.Add(this.awuIndexLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.afuIndexLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.awuTextBox);
			this.WeldsBracketsGroupBox.Controls.Add(this.afuTextBox);
			this.WeldsBracketsGroupBox.Controls.Add(this.BracketWebUpLabel);
			this.WeldsBracketsGroupBox.Controls.Add(this.BracketFlangeUpLabel);
			this.WeldsBracketsGroupBox.ForeColor = SystemColors.ControlText;
			resources.ApplyResources(this.WeldsBracketsGroupBox, "WeldsBracketsGroupBox");
			this.WeldsBracketsGroupBox.Name = "WeldsBracketsGroupBox";
			this.WeldsBracketsGroupBox.TabStop = false;
			this.awlIndexLabel.IndexCoeff = 0.9;
			this.awlIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.awlIndexLabel, "awlIndexLabel");
			this.awlIndexLabel.Name = "awlIndexLabel";
			this.aflIndexLabel.IndexCoeff = 0.9;
			this.aflIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.aflIndexLabel, "aflIndexLabel");
			this.aflIndexLabel.Name = "aflIndexLabel";
			resources.ApplyResources(this.BracketWebLowLabel, "BracketWebLowLabel");
			this.BracketWebLowLabel.Name = "BracketWebLowLabel";
			resources.ApplyResources(this.BracketFlangeLowLabel, "BracketFlangeLowLabel");
			this.BracketFlangeLowLabel.Name = "BracketFlangeLowLabel";
			this.awlTextBox.BackColor = Color.LightCoral;
			this.awlTextBox.ColorBackgroundDisabled = SystemColors.Control;
			this.awlTextBox.ColorBackgroundStandard = SystemColors.Window;
			this.awlTextBox.Complex = false;
			this.awlTextBox.ComplexSeparator = "\u00A0";
			this.awlTextBox.ComplexSpaceSeparator = false;
			this.awlTextBox.ComplexUnitOnEnd = false;
			this.awlTextBox.CorrectValue = null;
			this.awlTextBox.DataType = EControlType.Double;
			this.awlTextBox.Epsilon = 0.0;
			this.awlTextBox.InvalidCharacters = "";
			resources.ApplyResources(this.awlTextBox, "awlTextBox");
			this.awlTextBox.MaxTokens = 0;
			this.awlTextBox.MinTokens = 0;
			this.awlTextBox.Name = "awlTextBox";
			this.awlTextBox.OnDisableAction = EOnDisable.Black;
			this.awlTextBox.OriginalTextOnEnter = true;
			this.awlTextBox.RangeMax = 0.0;
			this.awlTextBox.RangeMin = 0.0;
			this.awlTextBox.RememberCorrect = true;
			this.awlTextBox.RoundingFractional = EFractialRound.Full;
			this.awlTextBox.RoundingIncrement = 1E-08;
			this.awlTextBox.Separator = ".";
			this.aflTextBox.BackColor = Color.LightCoral;
			this.aflTextBox.ColorBackgroundDisabled = SystemColors.Control;
			this.aflTextBox.ColorBackgroundStandard = SystemColors.Window;
			this.aflTextBox.Complex = false;
			this.aflTextBox.ComplexSeparator = "\u00A0";
			this.aflTextBox.ComplexSpaceSeparator = false;
			this.aflTextBox.ComplexUnitOnEnd = false;
			this.aflTextBox.CorrectValue = null;
			this.aflTextBox.DataType = EControlType.Double;
			this.aflTextBox.Epsilon = 0.0;
			this.aflTextBox.InvalidCharacters = "";
			resources.ApplyResources(this.aflTextBox, "aflTextBox");
			this.aflTextBox.MaxTokens = 0;
			this.aflTextBox.MinTokens = 0;
			this.aflTextBox.Name = "aflTextBox";
			this.aflTextBox.OnDisableAction = EOnDisable.Black;
			this.aflTextBox.OriginalTextOnEnter = true;
			this.aflTextBox.RangeMax = 0.0;
			this.aflTextBox.RangeMin = 0.0;
			this.aflTextBox.RememberCorrect = true;
			this.aflTextBox.RoundingFractional = EFractialRound.Full;
			this.aflTextBox.RoundingIncrement = 1E-08;
			this.aflTextBox.Separator = ".";
			this.awuIndexLabel.IndexCoeff = 0.9;
			this.awuIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.awuIndexLabel, "awuIndexLabel");
			this.awuIndexLabel.Name = "awuIndexLabel";
			this.afuIndexLabel.IndexCoeff = 0.9;
			this.afuIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.afuIndexLabel, "afuIndexLabel");
			this.afuIndexLabel.Name = "afuIndexLabel";
			this.afuTextBox.BackColor = Color.LightCoral;
			this.afuTextBox.ColorBackgroundDisabled = SystemColors.Control;
			this.afuTextBox.ColorBackgroundStandard = SystemColors.Window;
			this.afuTextBox.Complex = false;
			this.afuTextBox.ComplexSeparator = "\u00A0";
			this.afuTextBox.ComplexSpaceSeparator = false;
			this.afuTextBox.ComplexUnitOnEnd = false;
			this.afuTextBox.CorrectValue = null;
			this.afuTextBox.DataType = EControlType.Double;
			this.afuTextBox.Epsilon = 0.0;
			this.afuTextBox.InvalidCharacters = "";
			resources.ApplyResources(this.afuTextBox, "afuTextBox");
			this.afuTextBox.MaxTokens = 0;
			this.afuTextBox.MinTokens = 0;
			this.afuTextBox.Name = "afuTextBox";
			this.afuTextBox.OnDisableAction = EOnDisable.Black;
			this.afuTextBox.OriginalTextOnEnter = true;
			this.afuTextBox.RangeMax = 0.0;
			this.afuTextBox.RangeMin = 0.0;
			this.afuTextBox.RememberCorrect = true;
			this.afuTextBox.RoundingFractional = EFractialRound.Full;
			this.afuTextBox.RoundingIncrement = 1E-08;
			this.afuTextBox.Separator = ".";
			this.awuTextBox.BackColor = Color.LightCoral;
			this.awuTextBox.ColorBackgroundDisabled = SystemColors.Control;
			this.awuTextBox.ColorBackgroundStandard = SystemColors.Window;
			this.awuTextBox.Complex = false;
			this.awuTextBox.ComplexSeparator = "\u00A0";
			this.awuTextBox.ComplexSpaceSeparator = false;
			this.awuTextBox.ComplexUnitOnEnd = false;
			this.awuTextBox.CorrectValue = null;
			this.awuTextBox.DataType = EControlType.Double;
			this.awuTextBox.Epsilon = 0.0;
			this.awuTextBox.InvalidCharacters = "";
			resources.ApplyResources(this.awuTextBox, "awuTextBox");
			this.awuTextBox.MaxTokens = 0;
			this.awuTextBox.MinTokens = 0;
			this.awuTextBox.Name = "awuTextBox";
			this.awuTextBox.OnDisableAction = EOnDisable.Black;
			this.awuTextBox.OriginalTextOnEnter = true;
			this.awuTextBox.RangeMax = 0.0;
			this.awuTextBox.RangeMin = 0.0;
			this.awuTextBox.RememberCorrect = true;
			this.awuTextBox.RoundingFractional = EFractialRound.Full;
			this.awuTextBox.RoundingIncrement = 1E-08;
			this.awuTextBox.Separator = ".";
			resources.ApplyResources(this.BracketWebUpLabel, "BracketWebUpLabel");
			this.BracketWebUpLabel.Name = "BracketWebUpLabel";
			resources.ApplyResources(this.BracketFlangeUpLabel, "BracketFlangeUpLabel");
			this.BracketFlangeUpLabel.Name = "BracketFlangeUpLabel";
			resources.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(this.WeldsBracketsGroupBox);
			base.Controls.Add(this.WeldsBeamGroupBox);
			base.Controls.Add(this.WeldsPlateWebGroupBox);
			base.Controls.Add(this.pictureBox);
			base.Name = "UserControlWelds";
			base.VisibleChanged += new EventHandler(this.UserControlWelds_VisibleChanged);
			((ISupportInitialize)this.pictureBox).EndInit();
			this.WeldsPlateWebGroupBox.ResumeLayout(false);
			this.WeldsPlateWebGroupBox.PerformLayout();
			this.WeldsBeamGroupBox.ResumeLayout(false);
			this.WeldsBeamGroupBox.PerformLayout();
			this.WeldsBracketsGroupBox.ResumeLayout(false);
			this.WeldsBracketsGroupBox.PerformLayout();
			base.ResumeLayout(false);
		}

		/// <summary>
		/// Composes the sketch in layers on a fresh bitmap. The layers are the fixed section view,
		/// then the bracket and web stiffener layer, then the stiffener layer, then the web view
		/// and plate views. Each layer is drawn at the top-left corner at its own size, so later
		/// layers cover earlier ones where they overlap.
		/// </summary>
		public void DrawConnectionImage()
		{
			// With no data the method does nothing, and the picture box keeps its previous image
			// and background.
			if (base.ThisData != null)
			{
				// Only these two connection types set a background; any other kneeType leaves the
				// previous background in place.
				switch (base.ThisData.Global.kneeType)
				{
				case GlobalParams.Type.beam2column:
				{
					this.pictureBox.BackgroundImage = this.GetImageCol();
					break;
				}
				case GlobalParams.Type.beam2column_continue:
				{
					this.pictureBox.BackgroundImage = this.GetImageBeam();
					break;
				}
				}
				// The canvas matches the picture box size in pixels, so any part of a layer beyond
				// that size is cut off.
				Bitmap b = new Bitmap(this.pictureBox.Width, this.pictureBox.Height);
				Graphics graphics = Graphics.FromImage(b);
				graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.SectionAa(), new System.Drawing.Point(0, 0));
				// This can be null. For example, with no brackets, no additional web stiffener and
				// no horizontal column stiffeners, GetImageForStiffs returns null, and this layer
				// is skipped.
				Image imageForConnection = this.GetImageForConnection();
				if (imageForConnection != null)
				{
					graphics.DrawImage(imageForConnection, new System.Drawing.Point(0, 0));
				}
				// Null only for a bracket type outside none, bracket and vstiff, because all nine
				// known combinations assign an image.
				Image imageForStiffeners = this.GetImageForStiffeners();
				if (imageForStiffeners != null)
				{
					graphics.DrawImage(imageForStiffeners, new System.Drawing.Point(0, 0));
				}
				// The web view appears when horizontal column stiffeners exist, or when the
				// additional web stiffener is diagonal, even without horizontal stiffeners.
				if (base.ThisData.Stiffeners.HorClmn.exist || base.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.diagonal)
				{
					graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.WeldsStiffWebViewUpLow(), 0, 0);
				}
				// Plate views are split on HorClmn.exist. For example, with horizontal stiffeners
				// and a one-sided plate (bilateral false), WeldsOnePlateWebViewUpLow is drawn;
				// without horizontal stiffeners, the NoStiff variants are used instead.
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					if (base.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate)
					{
						if (base.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral)
						{
							graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.WeldsDoublePlateWebViewUpLow(), 0, 0);
						}
						else
						{
							graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.WeldsOnePlateWebViewUpLow(), 0, 0);
						}
					}
				}
				else if (base.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate)
				{
					if (base.ThisData.Stiffeners.AddClmnWeb.Plate.bilateral)
					{
						graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.WeldsDoublePlateWebViewUpLowNoStiff(), 0, 0);
					}
					else
					{
						graphics.DrawImage(REX.DSteelConnB2CEP.Properties.Resources.WeldsOnePlateWebViewUpLowNoStiff(), 0, 0);
					}
				}
				// The Graphics object is disposed after the last draw, while the bitmap stays in
				// use as the picture box image.
				this.pictureBox.Image = b;
				graphics.Dispose();
			}
		}

		/// <summary>
		/// Picks the background for beam2column from three upper types, three lower types and
		/// bolted or welded, which gives 18 bitmaps. Welded joints use the BcWelded names. For
		/// example, upper bracket, lower vstiff and not bolted gives BcWeldedUpBracketLowStiff. An
		/// unknown bracket type returns null, which removes the background.
		/// </summary>
		private Image GetImageCol()
		{
			Image img = null;
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpNoneLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpNoneLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpNoneLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpNoneLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpNoneLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpNoneLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpBracketLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpBracketLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpBracketLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpBracketLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpBracketLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpBracketLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpStiffLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpStiffLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpStiffLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpStiffLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcUpStiffLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.BcWeldedUpStiffLowStiff();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Same three-by-three-by-two choice for beam2column_continue, but the bolted names are not
		/// uniform. None/none uses StiffUpNoneLowNone and vstiff/none uses StiffUpStiffLowNone,
		/// while the other bolted cases use Welds names. All welded cases use WeldedStiff names.
		/// </summary>
		private Image GetImageBeam()
		{
			Image img = null;
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.StiffUpNoneLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpNoneLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpNoneLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpNoneLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpBracketLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpBracketLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpBracketLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.StiffUpStiffLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpStiffLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpStiffLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpStiffLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpStiffLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldedStiffUpStiffLowStiff();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Dispatches on upper then lower bracket type. Several helpers only delegate, so just four
		/// selections remain: GetImageForStiffs, GetImageForNoBr_Br, GetImageForBr_Br and
		/// GetImageForBr_NoBracket. A vstiff on either end gives the same layer as none. The helper
		/// names read the lower part first, then the upper part.
		/// </summary>
		private Image GetImageForConnection()
		{
			Image img = null;
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					img = this.GetImageForStiffs();
					break;
				case BracketParams.Type.vstiff:
					img = this.GetImageForVS_NoBracket();
					break;
				case BracketParams.Type.bracket:
					img = this.GetImageForBr_NoBracket();
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					img = this.GetImageForNoBr_Br();
					break;
				case BracketParams.Type.bracket:
					img = this.GetImageForBr_Br();
					break;
				case BracketParams.Type.vstiff:
					img = this.GetImageForVS_Br();
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					img = this.GetImageForNoBr_VS();
					break;
				case BracketParams.Type.bracket:
					img = this.GetImageForBr_VS();
					break;
				case BracketParams.Type.vstiff:
					img = this.GetImageForVS_VS();
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Picks the web stiffener layer when neither end is a real bracket. With no additional
		/// stiffener it returns an image only if horizontal stiffeners exist. A plate or diagonal
		/// always returns one, and each choice has a Hor variant for when horizontal stiffeners
		/// exist. For example, a double diagonal without horizontal stiffeners gives
		/// WeldsUpNoneLowNoneWebDouble. An unknown diagonal type returns null.
		/// </summary>
		private Image GetImageForStiffs()
		{
			Image img = null;
			switch (base.ThisData.Stiffeners.AddClmnWeb.type)
			{
			case StiffenersParams.AdditionalOnColumn.Type.none:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebHor();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.plate:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebHorPlate();
				}
				else
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebPlate();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.diagonal:
				switch (base.ThisData.Stiffeners.AddClmnWeb.Diagonal.type)
				{
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebHorLeft();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebLeft();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebHorRight();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebRight();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebHorDouble();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowNoneWebDouble();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Same decision tree as GetImageForStiffs, using the UpBracketLowNone bitmaps, for an
		/// upper bracket with no bracket below.
		/// </summary>
		private Image GetImageForNoBr_Br()
		{
			Image img = null;
			switch (base.ThisData.Stiffeners.AddClmnWeb.type)
			{
			case StiffenersParams.AdditionalOnColumn.Type.none:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebHor();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.plate:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebHorPlate();
				}
				else
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebPlate();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.diagonal:
				switch (base.ThisData.Stiffeners.AddClmnWeb.Diagonal.type)
				{
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebHorLeft();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebLeft();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebHorRight();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebRight();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebHorDouble();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowNoneWebDouble();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Same decision tree using the UpBracketLowBracket bitmaps, for brackets at both ends.
		/// </summary>
		private Image GetImageForBr_Br()
		{
			Image img = null;
			switch (base.ThisData.Stiffeners.AddClmnWeb.type)
			{
			case StiffenersParams.AdditionalOnColumn.Type.none:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebHor();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.plate:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebHorPlate();
				}
				else
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebPlate();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.diagonal:
				switch (base.ThisData.Stiffeners.AddClmnWeb.Diagonal.type)
				{
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebHorLeft();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebLeft();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebHorRight();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebRight();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebHorDouble();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpBracketLowBracketWebDouble();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// An upper bracket over a lower vstiff reuses the upper-bracket, no-lower-bracket layer.
		/// </summary>
		private Image GetImageForVS_Br()
		{
			return this.GetImageForNoBr_Br();
		}

		/// <summary>
		/// An upper none over a lower vstiff reuses the no-bracket stiffener layer.
		/// </summary>
		private Image GetImageForVS_NoBracket()
		{
			return this.GetImageForStiffs();
		}

		/// <summary>
		/// Same decision tree using the UpNoneLowBracket bitmaps, for a lower bracket with no
		/// bracket above, and also for a lower bracket under an upper vstiff.
		/// </summary>
		private Image GetImageForBr_NoBracket()
		{
			Image img = null;
			switch (base.ThisData.Stiffeners.AddClmnWeb.type)
			{
			case StiffenersParams.AdditionalOnColumn.Type.none:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebHor();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.plate:
				if (base.ThisData.Stiffeners.HorClmn.exist)
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebHorPlate();
				}
				else
				{
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebPlate();
				}
				break;
			case StiffenersParams.AdditionalOnColumn.Type.diagonal:
				switch (base.ThisData.Stiffeners.AddClmnWeb.Diagonal.type)
				{
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebHorLeft();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebLeft();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebHorRight();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebRight();
					}
					break;
				case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
					if (base.ThisData.Stiffeners.HorClmn.exist)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebHorDouble();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsUpNoneLowBracketWebDouble();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// An upper vstiff over a lower none uses the no-bracket stiffener layer.
		/// </summary>
		private Image GetImageForNoBr_VS()
		{
			return this.GetImageForStiffs();
		}

		/// <summary>
		/// A lower bracket under an upper vstiff gives the same layer as a lower bracket with
		/// nothing above.
		/// </summary>
		private Image GetImageForBr_VS()
		{
			return this.GetImageForBr_NoBracket();
		}

		/// <summary>
		/// Vstiffs at both ends use the no-bracket stiffener layer.
		/// </summary>
		private Image GetImageForVS_VS()
		{
			return this.GetImageForStiffs();
		}

		/// <summary>
		/// Picks the Th stiffener layer from the bracket pair. None/none has one bitmap whatever
		/// the bolted flag is, and every other pair switches to a WeldsWeldedTh bitmap when the
		/// joint is not bolted. For example, upper vstiff, lower bracket and bolted gives
		/// WeldsThUpStiffLowBracket.
		/// </summary>
		private Image GetImageForStiffeners()
		{
			Image img = null;
			switch (base.ThisData.BracketUpper.type)
			{
			case BracketParams.Type.none:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpNoneLowNone();
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpNoneLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpNoneLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpNoneLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpNoneLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.bracket:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpBracketLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpBracketLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpBracketLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpBracketLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpBracketLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpBracketLowStiff();
					}
					break;
				}
				break;
			case BracketParams.Type.vstiff:
				switch (base.ThisData.BracketLower.type)
				{
				case BracketParams.Type.none:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpStiffLowNone();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpStiffLowNone();
					}
					break;
				case BracketParams.Type.bracket:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpStiffLowBracket();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpStiffLowBracket();
					}
					break;
				case BracketParams.Type.vstiff:
					if (base.ThisData.Global.isBolted)
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsThUpStiffLowStiff();
					}
					else
					{
						img = REX.DSteelConnB2CEP.Properties.Resources.WeldsWeldedThUpStiffLowStiff();
					}
					break;
				}
				break;
			}
			return img;
		}

		/// <summary>
		/// Enables the plate group and its boxes only for a plate on the column web. Each disable
		/// is paired with EOnDisable.Clear in place of the Black set in InitializeComponent, and
		/// Black comes back once the boxes are enabled again.
		/// </summary>
		public void UpdatePlateEnabled()
		{
			bool enabled = base.ThisData.Stiffeners.AddClmnWeb.type == StiffenersParams.AdditionalOnColumn.Type.plate;
			this.WeldsPlateWebGroupBox.Enabled = enabled;
			this.ap1IndexLabel.Enabled = enabled;
			this.ap2IndexLabel.Enabled = enabled;
			this.horPlateEdit.Enabled = enabled;
			this.verPlateEdit.Enabled = enabled;
			this.verPlateLabel.Enabled = enabled;
			this.verPlateEdit.OnDisableAction = (enabled ? EOnDisable.Black : EOnDisable.Clear);
			this.horPlateEdit.OnDisableAction = (enabled ? EOnDisable.Black : EOnDisable.Clear);
		}

		/// <summary>
		/// Ties the stiffener box, its label and its index label to HorClmn.exist, and switches the
		/// box's disable action the same way UpdatePlateEnabled does.
		/// </summary>
		public void UpdateStiffenerEnabled()
		{
			this.stiffEdit.Enabled = base.ThisData.Stiffeners.HorClmn.exist;
			this.stiffLabel.Enabled = base.ThisData.Stiffeners.HorClmn.exist;
			this.asIndexLabel.Enabled = base.ThisData.Stiffeners.HorClmn.exist;
			this.stiffEdit.OnDisableAction = (base.ThisData.Stiffeners.HorClmn.exist ? EOnDisable.Black : EOnDisable.Clear);
		}

		/// <summary>
		/// For example, upper vstiff with lower bracket: the group is enabled, the upper flange
		/// label, index label and box are disabled, and the lower flange ones are enabled.
		/// </summary>
		public void UpdateBracketEnabled()
		{
			// upperBracket is true when the upper part is a bracket, and lowerBracket when the lower
			// part is a bracket. A vstiff does not count as a bracket here.
			bool upperBracket = base.ThisData.BracketUpper.type == BracketParams.Type.bracket;
			bool lowerBracket = base.ThisData.BracketLower.type == BracketParams.Type.bracket;
			this.WeldsBracketsGroupBox.Enabled = (upperBracket || lowerBracket);
			this.BracketFlangeUpLabel.Enabled = upperBracket;
			this.afuIndexLabel.Enabled = upperBracket;
			this.afuTextBox.Enabled = upperBracket;
			this.BracketFlangeLowLabel.Enabled = lowerBracket;
			this.aflIndexLabel.Enabled = lowerBracket;
			this.aflTextBox.Enabled = lowerBracket;
		}

		/// <summary>
		/// Refreshes only the enable states when the control is shown, so changes made to ThisData
		/// while it was hidden are reflected. The sketch is not redrawn here.
		/// </summary>
		private void UserControlWelds_VisibleChanged(object sender, EventArgs e)
		{
			if (base.Visible)
			{
				this.UpdatePlateEnabled();
				this.UpdateStiffenerEnabled();
				this.UpdateBracketEnabled();
			}
		}

		protected override void InitializeControl_Common()
		{
			// All nine weld fields are registered with the SectionDimension unit kind and the same
			// third argument. Their display conversion and the minimum set below act on base
			// values.
			REX.Common.REXUnits.EnumUnits enumUnits = REX.Common.REXUnits.EnumUnits.SectionDimension;
			base.DFM.AddUnitObject(this.flangeEdit, enumUnits, 1);
			base.DFM.AddUnitObject(this.webEdit, enumUnits, 1);
			base.DFM.AddUnitObject(this.stiffEdit, enumUnits, 1);
			base.DFM.AddUnitObject(this.horPlateEdit, enumUnits, 1);
			base.DFM.AddUnitObject(this.verPlateEdit, enumUnits, 1);
			base.DFM.AddUnitObject(this.afuTextBox, enumUnits, 1);
			base.DFM.AddUnitObject(this.awuTextBox, enumUnits, 1);
			base.DFM.AddUnitObject(this.aflTextBox, enumUnits, 1);
			base.DFM.AddUnitObject(this.awlTextBox, enumUnits, 1);
			// Each box gets the same lower bound, 1E-12 in base units, so a zero weld size falls
			// below it.
			base.DFM.SetBaseMinValue(this.flangeEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.webEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.stiffEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.horPlateEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.verPlateEdit, true, 1E-12);
			base.DFM.SetBaseMinValue(this.afuTextBox, true, 1E-12);
			base.DFM.SetBaseMinValue(this.awuTextBox, true, 1E-12);
			base.DFM.SetBaseMinValue(this.aflTextBox, true, 1E-12);
			base.DFM.SetBaseMinValue(this.awlTextBox, true, 1E-12);
		}

		/// <summary>
		/// Copies each box's value into ThisData.Welds, converted by DFM to base units. The
		/// disabled boxes are read as well.
		/// </summary>
		protected override void SetData_Common()
		{
			base.ThisData.Welds.flange = base.DFM.GetDataBase(this.flangeEdit);
			base.ThisData.Welds.web = base.DFM.GetDataBase(this.webEdit);
			base.ThisData.Welds.stiff = base.DFM.GetDataBase(this.stiffEdit);
			base.ThisData.Welds.Plate.hor = base.DFM.GetDataBase(this.verPlateEdit);
			base.ThisData.Welds.Plate.ver = base.DFM.GetDataBase(this.horPlateEdit);
			base.ThisData.Welds.BracketUp.flange = base.DFM.GetDataBase(this.afuTextBox);
			base.ThisData.Welds.BracketUp.web = base.DFM.GetDataBase(this.awuTextBox);
			base.ThisData.Welds.BracketLow.flange = base.DFM.GetDataBase(this.aflTextBox);
			base.ThisData.Welds.BracketLow.web = base.DFM.GetDataBase(this.awlTextBox);
		}

		/// <summary>
		/// Loads the stored base values into the boxes first, then updates the enable states and
		/// redraws the sketch, so the page matches ThisData after each load.
		/// </summary>
		protected override void SetDialog_Common()
		{
			base.DFM.SetDataBase(this.flangeEdit, base.ThisData.Welds.flange);
			base.DFM.SetDataBase(this.webEdit, base.ThisData.Welds.web);
			base.DFM.SetDataBase(this.stiffEdit, base.ThisData.Welds.stiff);
			base.DFM.SetDataBase(this.verPlateEdit, base.ThisData.Welds.Plate.hor);
			base.DFM.SetDataBase(this.horPlateEdit, base.ThisData.Welds.Plate.ver);
			base.DFM.SetDataBase(this.afuTextBox, base.ThisData.Welds.BracketUp.flange);
			base.DFM.SetDataBase(this.awuTextBox, base.ThisData.Welds.BracketUp.web);
			base.DFM.SetDataBase(this.aflTextBox, base.ThisData.Welds.BracketLow.flange);
			base.DFM.SetDataBase(this.awlTextBox, base.ThisData.Welds.BracketLow.web);
			this.UpdatePlateEnabled();
			this.UpdateStiffenerEnabled();
			this.UpdateBracketEnabled();
			this.DrawConnectionImage();
		}

		/// <summary>
		/// Applies the control texts through a shared helper. The cast throws InvalidCastException
		/// if ThisExtension is not a SteelConnectionExtension.
		/// </summary>
		protected override void SetLayout_Common()
		{
			ControlStateUpdater.SetUserControlTexts((SteelConnectionExtension)base.ThisExtension, this);
		}
	}
}
