/*
 * Edits the stiffener dimensions of a column base joint through seven length boxes (ls, hs, ws,
 * ts, tp, d1, d2), an image combo of stiffener variants and a preview picture. Values move from
 * ThisData into the boxes through DFM.SetDataBase in the SetDialog methods, and back through
 * DFM.GetDataBase in the SetData methods. Most behaviour comes in pairs: a code-independent
 * variant and a Robot variant, each reached through a string key passed to Query. The combo is
 * refilled for the I, O or R section shape, and its selection is then restored from the stored
 * subtype. Any change of selection writes the index back into ThisData, redraws the picture,
 * re-evaluates which boxes are enabled, and refreshes the anchorage and welds editors.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using ColumnBaseJoint;
using ConnectionEditing;
using ControlUnitHelpers;
using ImageComboControls;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.Common.Steel.Connections;
using static REX.DSteelConnColumnB.Data;
using REX.DSteelConnColumnB.Properties;
using REX.DSteelConnColumnB.Resources.Strings;
using RobotIntegration;

namespace ColumnStiffeners
{
	/// <summary>
	/// The combo's item index does double duty. It is written straight into simpleStiff.subType,
	/// trapezoidStiff.subType or pinnComplStiffType, so the order in which images are added to
	/// stiffTypeImageList decides which stored value each item means.
	/// </summary>
	internal class StiffenersControl : ConnectionEditorControl
	{
		/// <summary>
		/// These keys match the case labels of Query_CodeIndependent and Query_Robot. A key that an
		/// override does not list falls through that switch, and the override returns null without
		/// doing anything.
		/// </summary>
		private const string QueryStiffTypeComboInitialize = "StiffTypeComboInitialize";

		private const string QuerySetShapeParam = "SetShapeParam";

		private const string QueryShowProperControls = "ShowProperControls";

		private const string QueryIAdditionalComboRevitInitialize = "I_AdditionalComboRevitInitialize";

		private const string QueryOAdditionalComboRevitInitialize = "O_AdditionalComboRevitInitialize";

		private const string QuerySetProperPicture = "SetProperPicture";

		/// <summary>
		/// Owns stiffTypeImageList, which is created with this container, so disposing the
		/// container also frees the combo images.
		/// </summary>
		private IContainer components;

		private REXPictureBox pictureBox;

		private GroupBox stiffenersGroupBox;

		private ImageComboBox typeComboBoxImage;

		private Label wsLabel;

		private Label hsLabel;

		private Label lsLabel;

		private REXEditBox wsEditBox;

		private REXEditBox hsEditBox;

		private REXEditBox lsEditBox;

		private Label typeLabel;

		private REXIndexLabel tsIndexLabel;

		private REXEditBox tsEditBox;

		private Label tsLabel;

		private REXIndexLabel wsIndexLabel;

		private REXIndexLabel hsIndexLabel;

		private REXIndexLabel lsIndexLabel;

		private REXIndexLabel d1IndexLabel;

		private Label d2Label;

		private Label d1Label;

		private REXEditBox d2EditBox;

		private REXEditBox d1EditBox;

		private REXIndexLabel d2IndexLabel;

		/// <summary>
		/// Shared by every FillCombo method. Each method clears and refills it, or appends to it,
		/// and the combo's ImageComboItem entries are indices into it. Image position and combo
		/// index are therefore always the same number.
		/// </summary>
		private ImageList stiffTypeImageList;

		private REXIndexLabel tpIndexLabel;

		private REXEditBox tpEditBox;

		private Label tpLabel;

		/// <summary>
		/// Holds the designer text of wsLabel. SetDialogValues and SetDialog_Robot can replace that
		/// text with the wedge spacing caption, and this copy lets them put the original back.
		/// </summary>
		private string defaultWsLabelText;

		/// <summary>
		/// InitializeComponent must run first, because it creates the labels and edit boxes that
		/// the later initialization reads and registers.
		/// </summary>
		public StiffenersControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
			InitializeControl();
		}

		static StiffenersControl()
		{
		}

		/// <summary>
		/// Standard disposal pattern. components is only disposed when disposing is true, and the
		/// base class is always called afterwards.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout. All seven edit boxes get the same settings: unit-aware data type, a
		/// 0..0 range, KeepValue when disabled, and a 1E-08 rounding increment. The combo's
		/// SelectedIndexChanged handler is attached here, so every later assignment to
		/// SelectedIndex that changes the selection also runs
		/// TypeComboBoxImage_SelectedIndexChanged.
		/// </summary>
		private void InitializeComponent()
		{
			components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(StiffenersControl));
			pictureBox = new REXPictureBox();
			stiffenersGroupBox = new GroupBox();
			tpIndexLabel = new REXIndexLabel();
			tpEditBox = new REXEditBox();
			tpLabel = new Label();
			d2EditBox = new REXEditBox();
			d1EditBox = new REXEditBox();
			d2IndexLabel = new REXIndexLabel();
			d1IndexLabel = new REXIndexLabel();
			d2Label = new Label();
			d1Label = new Label();
			tsIndexLabel = new REXIndexLabel();
			tsEditBox = new REXEditBox();
			tsLabel = new Label();
			wsIndexLabel = new REXIndexLabel();
			hsIndexLabel = new REXIndexLabel();
			lsIndexLabel = new REXIndexLabel();
			wsLabel = new Label();
			hsLabel = new Label();
			lsLabel = new Label();
			wsEditBox = new REXEditBox();
			hsEditBox = new REXEditBox();
			lsEditBox = new REXEditBox();
			typeLabel = new Label();
			typeComboBoxImage = new ImageComboBox();
			stiffTypeImageList = new ImageList(components);
			((System.ComponentModel.ISupportInitialize)pictureBox).BeginInit();
			stiffenersGroupBox.SuspendLayout();
			SuspendLayout();
			pictureBox.BackColor = Color.White;
			pictureBox.BorderStyle = BorderStyle.FixedSingle;
			resources.ApplyResources(pictureBox, "pictureBox");
			pictureBox.Name = "pictureBox";
			pictureBox.TabStop = false;
			stiffenersGroupBox.Controls.Add(tpIndexLabel);
			stiffenersGroupBox.Controls.Add(tpEditBox);
			stiffenersGroupBox.Controls.Add(tpLabel);
			stiffenersGroupBox.Controls.Add(d2EditBox);
			stiffenersGroupBox.Controls.Add(d1EditBox);
			stiffenersGroupBox.Controls.Add(d2IndexLabel);
			stiffenersGroupBox.Controls.Add(d1IndexLabel);
			stiffenersGroupBox.Controls.Add(d2Label);
			stiffenersGroupBox.Controls.Add(d1Label);
			stiffenersGroupBox.Controls.Add(tsIndexLabel);
			stiffenersGroupBox.Controls.Add(tsEditBox);
			stiffenersGroupBox.Controls.Add(tsLabel);
			stiffenersGroupBox.Controls.Add(wsIndexLabel);
			stiffenersGroupBox.Controls.Add(hsIndexLabel);
			stiffenersGroupBox.Controls.Add(lsIndexLabel);
			stiffenersGroupBox.Controls.Add(wsLabel);
			stiffenersGroupBox.Controls.Add(hsLabel);
			stiffenersGroupBox.Controls.Add(lsLabel);
			stiffenersGroupBox.Controls.Add(wsEditBox);
			stiffenersGroupBox.Controls.Add(hsEditBox);
			stiffenersGroupBox.Controls.Add(lsEditBox);
			stiffenersGroupBox.Controls.Add(typeLabel);
			stiffenersGroupBox.Controls.Add(typeComboBoxImage);
			resources.ApplyResources(stiffenersGroupBox, "StiffenersGroupBox");
			stiffenersGroupBox.Name = "StiffenersGroupBox";
			stiffenersGroupBox.TabStop = false;
			tpIndexLabel.IndexCoeff = 0.9;
			tpIndexLabel.LeftAlign = false;
			resources.ApplyResources(tpIndexLabel, "tpIndexLabel");
			tpIndexLabel.Name = "tpIndexLabel";
			tpEditBox.BackColor = SystemColors.Window;
			tpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			tpEditBox.ColorBackgroundNeutral = SystemColors.Window;
			tpEditBox.ColorBackgroundStandard = SystemColors.Control;
			tpEditBox.Complex = false;
			tpEditBox.ComplexSpaceSeparator = false;
			tpEditBox.ComplexUnitOnEnd = false;
			tpEditBox.CorrectValue = "";
			tpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			tpEditBox.Epsilon = 0.0;
			tpEditBox.InvalidCharacters = "";
			resources.ApplyResources(tpEditBox, "tpEditBox");
			tpEditBox.MaxTokens = 0;
			tpEditBox.MinTokens = 0;
			tpEditBox.Name = "tpEditBox";
			tpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			tpEditBox.OriginalTextOnEnter = true;
			tpEditBox.RangeMax = 0.0;
			tpEditBox.RangeMin = 0.0;
			tpEditBox.RememberCorrect = true;
			tpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			tpEditBox.RoundingIncrement = 1E-08;
			tpEditBox.Separator = ".";
			resources.ApplyResources(tpLabel, "tpLabel");
			tpLabel.Name = "tpLabel";
			d2EditBox.BackColor = SystemColors.Window;
			d2EditBox.ColorBackgroundDisabled = SystemColors.Control;
			d2EditBox.ColorBackgroundNeutral = SystemColors.Window;
			d2EditBox.ColorBackgroundStandard = SystemColors.Control;
			d2EditBox.Complex = false;
			d2EditBox.ComplexSpaceSeparator = false;
			d2EditBox.ComplexUnitOnEnd = false;
			d2EditBox.CorrectValue = "";
			d2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			d2EditBox.Epsilon = 0.0;
			d2EditBox.InvalidCharacters = "";
			resources.ApplyResources(d2EditBox, "d2EditBox");
			d2EditBox.MaxTokens = 0;
			d2EditBox.MinTokens = 0;
			d2EditBox.Name = "d2EditBox";
			d2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			d2EditBox.OriginalTextOnEnter = true;
			d2EditBox.RangeMax = 0.0;
			d2EditBox.RangeMin = 0.0;
			d2EditBox.RememberCorrect = true;
			d2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			d2EditBox.RoundingIncrement = 1E-08;
			d2EditBox.Separator = ".";
			d1EditBox.BackColor = SystemColors.Window;
			d1EditBox.ColorBackgroundDisabled = SystemColors.Control;
			d1EditBox.ColorBackgroundNeutral = SystemColors.Window;
			d1EditBox.ColorBackgroundStandard = SystemColors.Control;
			d1EditBox.Complex = false;
			d1EditBox.ComplexSpaceSeparator = false;
			d1EditBox.ComplexUnitOnEnd = false;
			d1EditBox.CorrectValue = "";
			d1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			d1EditBox.Epsilon = 0.0;
			d1EditBox.InvalidCharacters = "";
			resources.ApplyResources(d1EditBox, "d1EditBox");
			d1EditBox.MaxTokens = 0;
			d1EditBox.MinTokens = 0;
			d1EditBox.Name = "d1EditBox";
			d1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			d1EditBox.OriginalTextOnEnter = true;
			d1EditBox.RangeMax = 0.0;
			d1EditBox.RangeMin = 0.0;
			d1EditBox.RememberCorrect = true;
			d1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			d1EditBox.RoundingIncrement = 1E-08;
			d1EditBox.Separator = ".";
			d2IndexLabel.IndexCoeff = 0.9;
			d2IndexLabel.LeftAlign = false;
			resources.ApplyResources(d2IndexLabel, "d2IndexLabel");
			d2IndexLabel.Name = "d2IndexLabel";
			d1IndexLabel.IndexCoeff = 0.9;
			d1IndexLabel.LeftAlign = false;
			resources.ApplyResources(d1IndexLabel, "d1IndexLabel");
			d1IndexLabel.Name = "d1IndexLabel";
			resources.ApplyResources(d2Label, "d2Label");
			d2Label.Name = "d2Label";
			resources.ApplyResources(d1Label, "d1Label");
			d1Label.Name = "d1Label";
			tsIndexLabel.IndexCoeff = 0.9;
			tsIndexLabel.LeftAlign = false;
			resources.ApplyResources(tsIndexLabel, "tsIndexLabel");
			tsIndexLabel.Name = "tsIndexLabel";
			tsEditBox.BackColor = SystemColors.Window;
			tsEditBox.ColorBackgroundDisabled = SystemColors.Control;
			tsEditBox.ColorBackgroundNeutral = SystemColors.Window;
			tsEditBox.ColorBackgroundStandard = SystemColors.Control;
			tsEditBox.Complex = false;
			tsEditBox.ComplexSpaceSeparator = false;
			tsEditBox.ComplexUnitOnEnd = false;
			tsEditBox.CorrectValue = "";
			tsEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			tsEditBox.Epsilon = 0.0;
			tsEditBox.InvalidCharacters = "";
			resources.ApplyResources(tsEditBox, "tsEditBox");
			tsEditBox.MaxTokens = 0;
			tsEditBox.MinTokens = 0;
			tsEditBox.Name = "tsEditBox";
			tsEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			tsEditBox.OriginalTextOnEnter = true;
			tsEditBox.RangeMax = 0.0;
			tsEditBox.RangeMin = 0.0;
			tsEditBox.RememberCorrect = true;
			tsEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			tsEditBox.RoundingIncrement = 1E-08;
			tsEditBox.Separator = ".";
			resources.ApplyResources(tsLabel, "tsLabel");
			tsLabel.Name = "tsLabel";
			wsIndexLabel.IndexCoeff = 0.9;
			wsIndexLabel.LeftAlign = false;
			resources.ApplyResources(wsIndexLabel, "wsIndexLabel");
			wsIndexLabel.Name = "wsIndexLabel";
			hsIndexLabel.IndexCoeff = 0.9;
			hsIndexLabel.LeftAlign = false;
			resources.ApplyResources(hsIndexLabel, "hsIndexLabel");
			hsIndexLabel.Name = "hsIndexLabel";
			lsIndexLabel.IndexCoeff = 0.9;
			lsIndexLabel.LeftAlign = false;
			resources.ApplyResources(lsIndexLabel, "lsIndexLabel");
			lsIndexLabel.Name = "lsIndexLabel";
			resources.ApplyResources(wsLabel, "wsLabel");
			wsLabel.Name = "wsLabel";
			resources.ApplyResources(hsLabel, "hsLabel");
			hsLabel.Name = "hsLabel";
			resources.ApplyResources(lsLabel, "lsLabel");
			lsLabel.Name = "lsLabel";
			wsEditBox.BackColor = SystemColors.Window;
			wsEditBox.ColorBackgroundDisabled = SystemColors.Control;
			wsEditBox.ColorBackgroundNeutral = SystemColors.Window;
			wsEditBox.ColorBackgroundStandard = SystemColors.Control;
			wsEditBox.Complex = false;
			wsEditBox.ComplexSpaceSeparator = false;
			wsEditBox.ComplexUnitOnEnd = false;
			wsEditBox.CorrectValue = "";
			wsEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			wsEditBox.Epsilon = 0.0;
			wsEditBox.InvalidCharacters = "";
			resources.ApplyResources(wsEditBox, "wsEditBox");
			wsEditBox.MaxTokens = 0;
			wsEditBox.MinTokens = 0;
			wsEditBox.Name = "wsEditBox";
			wsEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			wsEditBox.OriginalTextOnEnter = true;
			wsEditBox.RangeMax = 0.0;
			wsEditBox.RangeMin = 0.0;
			wsEditBox.RememberCorrect = true;
			wsEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			wsEditBox.RoundingIncrement = 1E-08;
			wsEditBox.Separator = ".";
			hsEditBox.BackColor = SystemColors.Window;
			hsEditBox.ColorBackgroundDisabled = SystemColors.Control;
			hsEditBox.ColorBackgroundNeutral = SystemColors.Window;
			hsEditBox.ColorBackgroundStandard = SystemColors.Control;
			hsEditBox.Complex = false;
			hsEditBox.ComplexSpaceSeparator = false;
			hsEditBox.ComplexUnitOnEnd = false;
			hsEditBox.CorrectValue = "";
			hsEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			hsEditBox.Epsilon = 0.0;
			hsEditBox.InvalidCharacters = "";
			resources.ApplyResources(hsEditBox, "hsEditBox");
			hsEditBox.MaxTokens = 0;
			hsEditBox.MinTokens = 0;
			hsEditBox.Name = "hsEditBox";
			hsEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			hsEditBox.OriginalTextOnEnter = true;
			hsEditBox.RangeMax = 0.0;
			hsEditBox.RangeMin = 0.0;
			hsEditBox.RememberCorrect = true;
			hsEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			hsEditBox.RoundingIncrement = 1E-08;
			hsEditBox.Separator = ".";
			lsEditBox.BackColor = SystemColors.Window;
			lsEditBox.ColorBackgroundDisabled = SystemColors.Control;
			lsEditBox.ColorBackgroundNeutral = SystemColors.Window;
			lsEditBox.ColorBackgroundStandard = SystemColors.Control;
			lsEditBox.Complex = false;
			lsEditBox.ComplexSpaceSeparator = false;
			lsEditBox.ComplexUnitOnEnd = false;
			lsEditBox.CorrectValue = "";
			lsEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.eUnitControl;
			lsEditBox.Epsilon = 0.0;
			lsEditBox.InvalidCharacters = "";
			resources.ApplyResources(lsEditBox, "lsEditBox");
			lsEditBox.MaxTokens = 0;
			lsEditBox.MinTokens = 0;
			lsEditBox.Name = "lsEditBox";
			lsEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KeepValue;
			lsEditBox.OriginalTextOnEnter = true;
			lsEditBox.RangeMax = 0.0;
			lsEditBox.RangeMin = 0.0;
			lsEditBox.RememberCorrect = true;
			lsEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Nothing;
			lsEditBox.RoundingIncrement = 1E-08;
			lsEditBox.Separator = ".";
			resources.ApplyResources(typeLabel, "TypeLabel");
			typeLabel.Name = "TypeLabel";
			typeComboBoxImage.DrawMode = DrawMode.OwnerDrawFixed;
			typeComboBoxImage.DropDownStyle = ComboBoxStyle.DropDownList;
			typeComboBoxImage.FormattingEnabled = true;
			resources.ApplyResources(typeComboBoxImage, "TypeComboBoxImage");
			typeComboBoxImage.Name = "TypeComboBoxImage";
			typeComboBoxImage.SelectedIndexChanged += TypeComboBoxImage_SelectedIndexChanged;
			stiffTypeImageList.ColorDepth = ColorDepth.Depth24Bit;
			resources.ApplyResources(stiffTypeImageList, "StiffTypeImageList");
			stiffTypeImageList.TransparentColor = Color.Transparent;
			resources.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(stiffenersGroupBox);
			base.Controls.Add(pictureBox);
			base.Name = "UsrCtrlStiffeners";
			((System.ComponentModel.ISupportInitialize)pictureBox).EndInit();
			stiffenersGroupBox.ResumeLayout(false);
			stiffenersGroupBox.PerformLayout();
			ResumeLayout(false);
		}

		/// <summary>
		/// Registers each of the seven boxes with DFM as a length unit object. Every dimension on
		/// this control is therefore converted between display units and the base units stored in
		/// ThisData.
		/// </summary>
		protected override void InitializeControl_Common()
		{
			// Must be captured here, before any SetDialog path rewrites wsLabel.Text. Otherwise
			// the default caption could not be restored.
			defaultWsLabelText = wsLabel.Text;
			REXUnits.EnumUnits enumUnits = REXUnits.EnumUnits.eLength;
			base.DFM.AddUnitObject(lsEditBox, enumUnits, 1);
			base.DFM.AddUnitObject(hsEditBox, enumUnits, 1);
			base.DFM.AddUnitObject(wsEditBox, enumUnits, 1);
			base.DFM.AddUnitObject(tsEditBox, enumUnits, 1);
			base.DFM.AddUnitObject(tpEditBox, enumUnits, 1);
			base.DFM.AddUnitObject(d1EditBox, enumUnits, 1);
			base.DFM.AddUnitObject(d2EditBox, enumUnits, 1);
		}

		/// <summary>
		/// After the common registration, each box gets a minimum base value of 1E-12, so the
		/// smallest accepted length sits just above zero.
		/// </summary>
		protected override void InitializeControl_CodeIndependent()
		{
			InitializeControl_Common();
			base.DFM.SetBaseMinValue(lsEditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(hsEditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(wsEditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(tsEditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(tpEditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(d1EditBox, true, 1E-12);
			base.DFM.SetBaseMinValue(d2EditBox, true, 1E-12);
		}

		protected override void SetLayout_Common()
		{
		}

		/// <summary>
		/// SetShapeParam runs first so that sectionShapeType is current before the combo is filled
		/// for that shape. The index labels are reset to their s captions, and then the combo is
		/// refilled and its selection restored. That restore can fire the selection handler and
		/// rewrite stored subtypes.
		/// </summary>
		protected override void SetDialog_Common()
		{
			SetShapeParam();
			hsIndexLabel.Text = "h{s} =";
			wsIndexLabel.Text = "w{s} =";
			tsIndexLabel.Text = "t{s} =";
			tpIndexLabel.Text = "t{hr} =";
			InitializeStiffTypeCombo();
		}

		private void SetDialogValues()
		{
			BaseStiffTypesParams.StiffTypes stiffType = base.ThisData.BaseStiffTypes.stiffType;
			switch (stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				// FillComboForISection adds eight trapezoid images, at indices 0 to 7, so an index
				// above 7 lies past them and switches the captions to the spacing set.
				if (typeComboBoxImage.SelectedIndex > 7)
				{
					wsLabel.Text = Texts.WedgeCtrlSpacing();
					hsIndexLabel.Text = "h{r} =";
					wsIndexLabel.Text = "s{r} =";
					tsIndexLabel.Text = "t{r} =";
				}
				else
				{
					wsLabel.Text = defaultWsLabelText;
					hsIndexLabel.Text = "h{s} =";
					wsIndexLabel.Text = "w{s} =";
					tsIndexLabel.Text = "t{s} =";
					tpIndexLabel.Text = "t{hr} =";
				}
				// In the trapezoid case tp is loaded from pinnComplStiff.thickHoriz, because
				// trapezoidStiff supplies no tp value here.
				base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.trapezoidStiff.length);
				base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.trapezoidStiff.height);
				base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.trapezoidStiff.width);
				base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.trapezoidStiff.thick);
				base.DFM.SetDataBase(d1EditBox, base.ThisData.Stiffeners.trapezoidStiff.cutHorizontal);
				base.DFM.SetDataBase(d2EditBox, base.ThisData.Stiffeners.trapezoidStiff.cutVertical);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.pinnComplStiff.thickHoriz);
				break;
			// A stiffType of none is shown exactly like simple.
			case BaseStiffTypesParams.StiffTypes.none:
			case BaseStiffTypesParams.StiffTypes.simple:
				// With a welded completion, hs, ws, ts and tp come from pinnComplStiff, while ls,
				// d1 and d2 still come from simpleStiff.
				if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds)
				{
					if (typeComboBoxImage.SelectedIndex > 6)
					{
						wsLabel.Text = Texts.WedgeCtrlSpacing();
						hsIndexLabel.Text = "h{r} =";
						wsIndexLabel.Text = "s{r} =";
						tsIndexLabel.Text = "t{r} =";
					}
					else
					{
						wsLabel.Text = defaultWsLabelText;
						hsIndexLabel.Text = "h{s} =";
						wsIndexLabel.Text = "w{s} =";
						tsIndexLabel.Text = "t{s} =";
						tpIndexLabel.Text = "t{hr} =";
					}
					base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.simpleStiff.length);
					// Under welds the hs box shows pinnComplStiff.length, not a height field.
					// SetData_CodeIndependent writes hs back into that same field.
					base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.pinnComplStiff.length);
					base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.pinnComplStiff.width);
					base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.pinnComplStiff.thick);
					base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.pinnComplStiff.thickHoriz);
					base.DFM.SetDataBase(d1EditBox, base.ThisData.Stiffeners.simpleStiff.cutHorizontal);
					base.DFM.SetDataBase(d2EditBox, base.ThisData.Stiffeners.simpleStiff.cutVertical);
				}
				else
				{
					wsLabel.Text = defaultWsLabelText;
					hsIndexLabel.Text = "h{s} =";
					wsIndexLabel.Text = "w{s} =";
					tsIndexLabel.Text = "t{s} =";
					tpIndexLabel.Text = "t{hr} =";
					base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.simpleStiff.length);
					base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.simpleStiff.height);
					base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.simpleStiff.width);
					base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.simpleStiff.thick);
					base.DFM.SetDataBase(d1EditBox, base.ThisData.Stiffeners.simpleStiff.cutHorizontal);
					base.DFM.SetDataBase(d2EditBox, base.ThisData.Stiffeners.simpleStiff.cutVertical);
					base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.pinnComplStiff.thickHoriz);
				}
				break;
			// Only ls, hs and ts are loaded for complex. ws, d1, d2 and tp keep whatever they last
			// held, and the index captions are left as they were.
			case BaseStiffTypesParams.StiffTypes.complex:
				wsLabel.Text = defaultWsLabelText;
				base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.complexStiff.length);
				base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.complexStiff.height);
				base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.complexStiff.thickStiff);
				break;
			}
		}

		/// <summary>
		/// The combo has to be filled and its selection restored before SetDialogValues runs,
		/// because the index thresholds there read typeComboBoxImage.SelectedIndex.
		/// </summary>
		protected override void SetDialog_CodeIndependent()
		{
			SetDialog_Common();
			SetDialogValues();
		}

		/// <summary>
		/// Unlike the code-independent path, the welded layout here depends on the data (a welded
		/// completion under JointCodeNumber.EURO or CM66), not on the combo index.
		/// </summary>
		protected override void SetDialog_Robot()
		{
			SetDialog_Common();
			switch (base.ThisData.BaseStiffTypes.stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.simple:
				// In this welded branch ls, d1 and d2 are not loaded, and ShowProperControlsRobot
				// disables and blanks them in the same situation.
				if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && (base.ThisData.Global.code == JointCodeNumber.EURO || base.ThisData.Global.code == JointCodeNumber.CM66))
				{
					wsLabel.Text = Texts.WedgeCtrlSpacing();
					hsIndexLabel.Text = "h{r} =";
					wsIndexLabel.Text = "s{r} =";
					tsIndexLabel.Text = "t{r} =";
					base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.pinnComplStiff.length);
					base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.pinnComplStiff.width);
					base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.pinnComplStiff.thick);
					base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.pinnComplStiff.thickHoriz);
				}
				else
				{
					wsLabel.Text = defaultWsLabelText;
					base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.simpleStiff.length);
					base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.simpleStiff.height);
					base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.simpleStiff.width);
					base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.simpleStiff.thick);
					base.DFM.SetDataBase(d1EditBox, base.ThisData.Stiffeners.simpleStiff.cutHorizontal);
					base.DFM.SetDataBase(d2EditBox, base.ThisData.Stiffeners.simpleStiff.cutVertical);
				}
				break;
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				wsLabel.Text = defaultWsLabelText;
				base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.trapezoidStiff.length);
				base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.trapezoidStiff.height);
				base.DFM.SetDataBase(wsEditBox, base.ThisData.Stiffeners.trapezoidStiff.width);
				base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.trapezoidStiff.thick);
				base.DFM.SetDataBase(d1EditBox, base.ThisData.Stiffeners.trapezoidStiff.cutHorizontal);
				base.DFM.SetDataBase(d2EditBox, base.ThisData.Stiffeners.trapezoidStiff.cutVertical);
				break;
			// Complex loads only ls, hs and ts, just as the code-independent path does.
			case BaseStiffTypesParams.StiffTypes.complex:
				wsLabel.Text = defaultWsLabelText;
				base.DFM.SetDataBase(lsEditBox, base.ThisData.Stiffeners.complexStiff.length);
				base.DFM.SetDataBase(hsEditBox, base.ThisData.Stiffeners.complexStiff.height);
				base.DFM.SetDataBase(tsEditBox, base.ThisData.Stiffeners.complexStiff.thickStiff);
				break;
			}
		}

		/// <summary>
		/// Copies every box into every stiffener struct, whatever the current stiffType, so all
		/// variants hold the same numbers. For example, hs = 0.3 in base units lands in
		/// simpleStiff.height, pinnComplStiff.length, trapezoidStiff.height and
		/// complexStiff.height.
		/// </summary>
		protected override void SetData_CodeIndependent()
		{
			double dataBase = base.DFM.GetDataBase(lsEditBox);
			double dataBase2 = base.DFM.GetDataBase(hsEditBox);
			double dataBase3 = base.DFM.GetDataBase(d1EditBox);
			double dataBase4 = base.DFM.GetDataBase(d2EditBox);
			double dataBase5 = base.DFM.GetDataBase(wsEditBox);
			double dataBase6 = base.DFM.GetDataBase(tsEditBox);
			double dataBase7 = base.DFM.GetDataBase(tpEditBox);
			base.ThisData.Stiffeners.simpleStiff.length = dataBase;
			base.ThisData.Stiffeners.simpleStiff.height = dataBase2;
			base.ThisData.Stiffeners.simpleStiff.width = dataBase5;
			base.ThisData.Stiffeners.simpleStiff.cutHorizontal = dataBase3;
			base.ThisData.Stiffeners.simpleStiff.cutVertical = dataBase4;
			base.ThisData.Stiffeners.simpleStiff.thick = dataBase6;
			base.ThisData.Stiffeners.pinnComplStiff.length = dataBase2;
			base.ThisData.Stiffeners.pinnComplStiff.width = dataBase5;
			base.ThisData.Stiffeners.pinnComplStiff.thick = dataBase6;
			// tp is stored twice, as pinnComplStiff.thickHoriz and as complexStiff.thickPlateHor.
			base.ThisData.Stiffeners.pinnComplStiff.thickHoriz = dataBase7;
			base.ThisData.Stiffeners.trapezoidStiff.height = dataBase2;
			base.ThisData.Stiffeners.trapezoidStiff.length = dataBase;
			base.ThisData.Stiffeners.trapezoidStiff.thick = dataBase6;
			base.ThisData.Stiffeners.trapezoidStiff.width = dataBase5;
			base.ThisData.Stiffeners.trapezoidStiff.cutHorizontal = dataBase3;
			base.ThisData.Stiffeners.trapezoidStiff.cutVertical = dataBase4;
			base.ThisData.Stiffeners.complexStiff.height = dataBase2;
			base.ThisData.Stiffeners.complexStiff.length = dataBase;
			base.ThisData.Stiffeners.complexStiff.thickStiff = dataBase6;
			base.ThisData.Stiffeners.complexStiff.thickPlateHor = dataBase7;
		}

		/// <summary>
		/// Writes only the struct that SetDialog_Robot loaded for the same stiffType and condition,
		/// so reading and writing stay paired. A stiffType of none writes nothing.
		/// </summary>
		protected override void SetData_Robot()
		{
			switch (base.ThisData.BaseStiffTypes.stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.simple:
				if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && (base.ThisData.Global.code == JointCodeNumber.EURO || base.ThisData.Global.code == JointCodeNumber.CM66))
				{
					base.ThisData.Stiffeners.pinnComplStiff.length = base.DFM.GetDataBase(hsEditBox);
					base.ThisData.Stiffeners.pinnComplStiff.width = base.DFM.GetDataBase(wsEditBox);
					base.ThisData.Stiffeners.pinnComplStiff.thick = base.DFM.GetDataBase(tsEditBox);
					base.ThisData.Stiffeners.pinnComplStiff.thickHoriz = base.DFM.GetDataBase(tpEditBox);
					// Leaving the switch here skips the simpleStiff writes, so in the welded case
					// ls, d1 and d2 are never stored.
					break;
				}
				base.ThisData.Stiffeners.simpleStiff.height = base.DFM.GetDataBase(hsEditBox);
				base.ThisData.Stiffeners.simpleStiff.length = base.DFM.GetDataBase(lsEditBox);
				base.ThisData.Stiffeners.simpleStiff.thick = base.DFM.GetDataBase(tsEditBox);
				base.ThisData.Stiffeners.simpleStiff.width = base.DFM.GetDataBase(wsEditBox);
				base.ThisData.Stiffeners.simpleStiff.cutHorizontal = base.DFM.GetDataBase(d1EditBox);
				base.ThisData.Stiffeners.simpleStiff.cutVertical = base.DFM.GetDataBase(d2EditBox);
				break;
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				base.ThisData.Stiffeners.trapezoidStiff.height = base.DFM.GetDataBase(hsEditBox);
				base.ThisData.Stiffeners.trapezoidStiff.length = base.DFM.GetDataBase(lsEditBox);
				base.ThisData.Stiffeners.trapezoidStiff.thick = base.DFM.GetDataBase(tsEditBox);
				base.ThisData.Stiffeners.trapezoidStiff.width = base.DFM.GetDataBase(wsEditBox);
				base.ThisData.Stiffeners.trapezoidStiff.cutHorizontal = base.DFM.GetDataBase(d1EditBox);
				base.ThisData.Stiffeners.trapezoidStiff.cutVertical = base.DFM.GetDataBase(d2EditBox);
				break;
			case BaseStiffTypesParams.StiffTypes.complex:
				base.ThisData.Stiffeners.complexStiff.height = base.DFM.GetDataBase(hsEditBox);
				base.ThisData.Stiffeners.complexStiff.length = base.DFM.GetDataBase(lsEditBox);
				base.ThisData.Stiffeners.complexStiff.thickStiff = base.DFM.GetDataBase(tsEditBox);
				break;
			}
		}

		/// <summary>
		/// There is no SetShapeParam case, so on this path SetShapeParam leaves sectionShapeType as
		/// it is stored in ThisData.
		/// </summary>
		protected override object Query_CodeIndependent(string query, params object[] args)
		{
			switch (query)
			{
			case "StiffTypeComboInitialize":
				InitializeStiffTypeComboCodeIndependent();
				break;
			case "ShowProperControls":
				ShowProperControlsCodeIndependent();
				break;
			// The two additional-item keys are handled only on this path. Under Query_Robot they
			// fall through, so the Robot combos never get the appended welded or pinned items.
			case "I_AdditionalComboRevitInitialize":
				AddWeldedItemsForISection();
				break;
			case "O_AdditionalComboRevitInitialize":
				AddPinnedItemsForOSection();
				break;
			case "SetProperPicture":
				SetProperPictureCodeIndependent();
				break;
			}
			return null;
		}

		protected override object Query_Robot(string query, params object[] args)
		{
			switch (query)
			{
			case "StiffTypeComboInitialize":
				InitializeStiffTypeComboRobot();
				break;
			case "SetShapeParam":
				// Maps the column's shapeType through the Robot factory into the I/O/R enum that
				// every combo and picture switch reads. It is the only place in this control that
				// writes sectionShapeType.
				base.ThisData.SectionShapeType.sectionShapeType = base.ThisMainExtension.RobotFactoryAccess.MapSectionShape(base.ThisData.Column.shapeType);
				break;
			case "ShowProperControls":
				ShowProperControlsRobot();
				break;
			case "SetProperPicture":
				SetProperPictureRobot();
				break;
			}
			return null;
		}

		private void InitializeStiffTypeCombo()
		{
			Query("StiffTypeComboInitialize");
		}

		/// <summary>
		/// Fills the combo for the current shape and then selects the stored variant. Shapes other
		/// than I, O and R leave the combo untouched.
		/// </summary>
		private void InitializeStiffTypeComboCodeIndependent()
		{
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			case SectionShapeTypeParams.SectionShapeType.I:
				FillComboForISection();
				break;
			case SectionShapeTypeParams.SectionShapeType.O:
				FillComboForOSection();
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				FillComboForRSection();
				break;
			}
			// Returns on an empty list, because setting SelectedIndex to 0 on a combo with no
			// items throws ArgumentOutOfRangeException.
			if (typeComboBoxImage.Items.Count <= 0)
			{
				return;
			}
			switch (base.ThisData.BaseStiffTypes.stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.simple:
				switch (base.ThisData.BaseStiffTypes.pinnCompl)
				{
				case BaseStiffTypesParams.PinnCompls.none:
					// A stored subtype past the end of the list falls back to the first item. When
					// that assignment changes the selection, the handler stores index 0 back as
					// the subtype. For example, subtype 5 with a two-item R list selects item 0
					// and then saves Variant0.
					if ((int)base.ThisData.Stiffeners.simpleStiff.subType >= typeComboBoxImage.Items.Count)
					{
						typeComboBoxImage.SelectedIndex = 0;
					}
					else
					{
						typeComboBoxImage.SelectedIndex = (int)base.ThisData.Stiffeners.simpleStiff.subType;
					}
					break;
				// Under welds the selection comes from pinnComplStiffType rather than from
				// simpleStiff.subType, because the handler stores a welded choice there.
				case BaseStiffTypesParams.PinnCompls.welds:
					if ((int)base.ThisData.BaseStiffTypes.pinnComplStiffType >= typeComboBoxImage.Items.Count)
					{
						typeComboBoxImage.SelectedIndex = 0;
					}
					else
					{
						typeComboBoxImage.SelectedIndex = (int)base.ThisData.BaseStiffTypes.pinnComplStiffType;
					}
					break;
				case BaseStiffTypesParams.PinnCompls.angles:
					typeComboBoxImage.SelectedIndex = 0;
					break;
				default:
					typeComboBoxImage.SelectedIndex = 0;
					break;
				}
				break;
			case BaseStiffTypesParams.StiffTypes.complex:
			{
				// A fixed base reuses simpleStiff.subType, read through the PinnComplStiffTypes
				// enum, while any other base uses pinnComplStiffType. Both are then taken as a
				// plain int index.
				int index = (int)((base.ThisData.Global.columnBaseType == ColumnBaseType.FIXED) ? ((BaseStiffTypesParams.PinnComplStiffTypes)base.ThisData.Stiffeners.simpleStiff.subType) : base.ThisData.BaseStiffTypes.pinnComplStiffType);
				// For example, index 4 with a one-item bracket list gives 0, and index 0 with that
				// list stays 0.
				typeComboBoxImage.SelectedIndex = (typeComboBoxImage.Items.Count > index) ? index : 0;
				break;
			}
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				if ((int)base.ThisData.Stiffeners.trapezoidStiff.subType >= typeComboBoxImage.Items.Count)
				{
					typeComboBoxImage.SelectedIndex = 0;
				}
				else
				{
					typeComboBoxImage.SelectedIndex = (int)base.ThisData.Stiffeners.trapezoidStiff.subType;
				}
				break;
			}
		}

		/// <summary>
		/// Differs from the code-independent version in three ways. Welds use pinnComplStiffType
		/// unless it is none, which maps to item 0. Complex always selects item 0. A pinnCompl
		/// outside the three listed values leaves the selection alone.
		/// </summary>
		private void InitializeStiffTypeComboRobot()
		{
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			case SectionShapeTypeParams.SectionShapeType.I:
				FillComboForISection();
				break;
			case SectionShapeTypeParams.SectionShapeType.O:
				FillComboForOSection();
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				FillComboForRSection();
				break;
			}
			if (typeComboBoxImage.Items.Count <= 0)
			{
				return;
			}
			switch (base.ThisData.BaseStiffTypes.stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.simple:
				switch (base.ThisData.BaseStiffTypes.pinnCompl)
				{
				case BaseStiffTypesParams.PinnCompls.none:
					// Count - 1 is the last valid index, so this test is the same as subtype >=
					// Count.
					if ((int)base.ThisData.Stiffeners.simpleStiff.subType > typeComboBoxImage.Items.Count - 1)
					{
						typeComboBoxImage.SelectedIndex = 0;
					}
					else
					{
						typeComboBoxImage.SelectedIndex = (int)base.ThisData.Stiffeners.simpleStiff.subType;
					}
					break;
				case BaseStiffTypesParams.PinnCompls.welds:
					// The welded index is assigned without comparing it with Items.Count.
					typeComboBoxImage.SelectedIndex = ((base.ThisData.BaseStiffTypes.pinnComplStiffType != BaseStiffTypesParams.PinnComplStiffTypes.none) ? ((int)base.ThisData.BaseStiffTypes.pinnComplStiffType) : 0);
					break;
				case BaseStiffTypesParams.PinnCompls.angles:
					typeComboBoxImage.SelectedIndex = 0;
					break;
				}
				break;
			case BaseStiffTypesParams.StiffTypes.complex:
				typeComboBoxImage.SelectedIndex = 0;
				break;
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				if ((int)base.ThisData.Stiffeners.trapezoidStiff.subType > typeComboBoxImage.Items.Count - 1)
				{
					typeComboBoxImage.SelectedIndex = 0;
				}
				else
				{
					typeComboBoxImage.SelectedIndex = (int)base.ThisData.Stiffeners.trapezoidStiff.subType;
				}
				break;
			}
		}

		private void SetShapeParam()
		{
			Query("SetShapeParam");
		}

		public void OpenStiffenerDialog()
		{
			ControlExtensions.ApplyUnitNamesToUserControl(base.ThisExtension, this);
		}

		/// <summary>
		/// Does nothing until ThisData is set. Otherwise it runs the same order as SetDialog_Common
		/// (shape, then combo) and then updates the enabled states.
		/// </summary>
		public void RefreshAll()
		{
			if (base.ThisData == null)
			{
				return;
			}
			SetShapeParam();
			InitializeStiffTypeCombo();
			RefreshProperControls();
		}

		public void RefreshProperControls()
		{
			Query("ShowProperControls");
		}

		/// <summary>
		/// Switches every box on, reloads values and captions through SetDialogValues, and then
		/// disables boxes by section shape. Labels are never disabled on this path, and
		/// OnDisableAction is not touched.
		/// </summary>
		private void ShowProperControlsCodeIndependent()
		{
			lsEditBox.Enabled = true;
			hsEditBox.Enabled = true;
			wsEditBox.Enabled = true;
			tsEditBox.Enabled = true;
			tpEditBox.Enabled = true;
			d1EditBox.Enabled = true;
			d2EditBox.Enabled = true;
			SetDialogValues();
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			case SectionShapeTypeParams.SectionShapeType.I:
			{
				// Uses the same thresholds as SetDialogValues: 6 for simple and 7 otherwise. For
				// example, simple with item 8 selected disables ls, d1 and d2 and keeps tp, while
				// item 3 disables only tp.
				int index = (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple) ? 6 : 7;
				if (typeComboBoxImage.SelectedIndex > index)
				{
					lsEditBox.Enabled = (d1EditBox.Enabled = (d2EditBox.Enabled = false));
				}
				else
				{
					tpEditBox.Enabled = false;
				}
				// An upper plate always switches off d1 and d2, even when the index check above
				// left them enabled.
				if (base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					d1EditBox.Enabled = (d2EditBox.Enabled = false);
				}
				break;
			}
			case SectionShapeTypeParams.SectionShapeType.O:
				// O sections never use ws or tp, and R sections never use tp.
				wsEditBox.Enabled = (tpEditBox.Enabled = false);
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				tpEditBox.Enabled = false;
				break;
			}
		}

		/// <summary>
		/// Works out enabled states under Robot: lsUsed and wsUsed tell whether ls and ws are used,
		/// welded is the welds completion, weldsWithoutStiffener is welds with no stiffener chosen
		/// (which disables nearly everything). Boxes that are disabled for not applying are set to
		/// EmptyText, so no stale value shows.
		/// </summary>
		private void ShowProperControlsRobot()
		{
			bool lsUsed = true;
			bool wsUsed = true;
			bool weldsWithoutStiffener = false;
			// Because weldsWithoutStiffener requires pinnCompl == welds, it can only be true when
			// welded is true as well.
			if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && base.ThisData.BaseStiffTypes.pinnComplStiffType == BaseStiffTypesParams.PinnComplStiffTypes.none)
			{
				weldsWithoutStiffener = true;
			}
			bool welded = false;
			if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds)
			{
				welded = true;
				lsUsed = false;
			}
			else
			{
				// This else only runs without welds, where weldsWithoutStiffener is false, so hs
				// always ends up enabled with KeepValue here. In the welded case hs keeps the
				// state it already had.
				hsLabel.Enabled = !weldsWithoutStiffener;
				hsIndexLabel.Enabled = !weldsWithoutStiffener;
				hsEditBox.OnDisableAction = (weldsWithoutStiffener ? Autodesk.REX.Controls.Common.EOnDisable.EmptyText : Autodesk.REX.Controls.Common.EOnDisable.KeepValue);
				hsEditBox.Enabled = !weldsWithoutStiffener;
			}
			tsLabel.Enabled = !weldsWithoutStiffener;
			tsIndexLabel.Enabled = !weldsWithoutStiffener;
			tsEditBox.OnDisableAction = (weldsWithoutStiffener ? Autodesk.REX.Controls.Common.EOnDisable.EmptyText : Autodesk.REX.Controls.Common.EOnDisable.KeepValue);
			tsEditBox.Enabled = !weldsWithoutStiffener;
			// tp is on only for a welded completion with a chosen stiffener, and is blanked in
			// every other case.
			tpLabel.Enabled = (welded && !weldsWithoutStiffener);
			tpIndexLabel.Enabled = (welded && !weldsWithoutStiffener);
			tpEditBox.OnDisableAction = ((welded && !weldsWithoutStiffener) ? Autodesk.REX.Controls.Common.EOnDisable.KeepValue : Autodesk.REX.Controls.Common.EOnDisable.EmptyText);
			tpEditBox.Enabled = (welded && !weldsWithoutStiffener);
			// Under JointCodeNumber.CM66 and EURO, d1 and d2 are always disabled and shown empty.
			if (base.ThisData.Global.code == JointCodeNumber.CM66 || base.ThisData.Global.code == JointCodeNumber.EURO)
			{
				d1Label.Enabled = (d2Label.Enabled = false);
				d1IndexLabel.Enabled = (d2IndexLabel.Enabled = false);
				d1EditBox.OnDisableAction = (d2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.EmptyText);
				d1EditBox.Enabled = (d2EditBox.Enabled = false);
			}
			else if (base.ThisData.Global.code == JointCodeNumber.PN03200 || base.ThisData.Global.code == JointCodeNumber.EURO2004 || base.ThisData.Global.code == JointCodeNumber.EURO2004_POL || base.ThisData.Global.code == JointCodeNumber.EURO2004_FRA)
			{
				// For the EN 2004 and PN codes, d1 is dropped under welds or an upper plate. d2 is
				// dropped under any welded completion. Codes in neither group leave d1 and d2 as
				// they were.
				if (welded || base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					d1Label.Enabled = false;
					d1IndexLabel.Enabled = false;
					d1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.EmptyText;
					d1EditBox.Enabled = false;
				}
				else
				{
					d1Label.Enabled = !weldsWithoutStiffener;
					d1IndexLabel.Enabled = !weldsWithoutStiffener;
					d1EditBox.OnDisableAction = (weldsWithoutStiffener ? Autodesk.REX.Controls.Common.EOnDisable.EmptyText : Autodesk.REX.Controls.Common.EOnDisable.KeepValue);
					d1EditBox.Enabled = !weldsWithoutStiffener;
				}
				d2Label.Enabled = (!welded && !weldsWithoutStiffener);
				d2IndexLabel.Enabled = (!welded && !weldsWithoutStiffener);
				d2EditBox.OnDisableAction = ((!welded && !weldsWithoutStiffener) ? Autodesk.REX.Controls.Common.EOnDisable.KeepValue : Autodesk.REX.Controls.Common.EOnDisable.EmptyText);
				d2EditBox.Enabled = (!welded && !weldsWithoutStiffener);
			}
			// ls and ws are only refined further when there is no completion. With welds, lsUsed
			// is already false and wsUsed stays true.
			if (base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.none)
			{
				switch (base.ThisData.SectionShapeType.sectionShapeType)
				{
				case SectionShapeTypeParams.SectionShapeType.O:
					// On O sections ws is unused under CM66 or EURO, or whenever a simple or
					// trapezoid stiffener has a subtype other than Variant1.
					if (base.ThisData.Global.code == JointCodeNumber.CM66 || base.ThisData.Global.code == JointCodeNumber.EURO || (base.ThisData.Stiffeners.simpleStiff.subType != StiffParams.SubTypes.Variant1 && (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple || base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid)))
					{
						wsUsed = false;
					}
					break;
				case SectionShapeTypeParams.SectionShapeType.R:
					switch (base.ThisData.BaseStiffTypes.stiffType)
					{
					case BaseStiffTypesParams.StiffTypes.simple:
						// For R simple outside CM66/EURO, Variant2 and Variant5 drop ls and every
						// other subtype drops ws. Under CM66/EURO, ws is always dropped.
						if (base.ThisData.Global.code != JointCodeNumber.CM66 && base.ThisData.Global.code != JointCodeNumber.EURO)
						{
							if (base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant2 || base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant5)
							{
								lsUsed = false;
							}
							else
							{
								wsUsed = false;
							}
						}
						else
						{
							wsUsed = false;
						}
						break;
					case BaseStiffTypesParams.StiffTypes.trapezoid:
						// The breaks skip the wsUsed = false line. ws therefore stays on for
						// Variant1 outside CM66/EURO, or for any nonzero subtype under CM66/EURO.
						// For example, EURO with subtype 0 turns ws off.
						if (base.ThisData.Global.code != JointCodeNumber.CM66 && base.ThisData.Global.code != JointCodeNumber.EURO)
						{
							if (base.ThisData.Stiffeners.trapezoidStiff.subType == StiffParams.SubTypes.Variant1)
							{
								break;
							}
						}
						else if (base.ThisData.Stiffeners.trapezoidStiff.subType != 0)
						{
							break;
						}
						wsUsed = false;
						break;
					}
					break;
				case SectionShapeTypeParams.SectionShapeType.I:
					switch (base.ThisData.BaseStiffTypes.stiffType)
					{
					case BaseStiffTypesParams.StiffTypes.simple:
						// Subtype 0 drops ws, and Variant1, Variant2 or Variant5 drop ls. A
						// subtype can hit both checks only if it is 0 and one of those at once, so
						// each subtype drops at most one of the two.
						if (base.ThisData.Stiffeners.simpleStiff.subType == 0)
						{
							wsUsed = false;
						}
						if (base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant1 || base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant2 || base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant5)
						{
							lsUsed = false;
						}
						break;
					case BaseStiffTypesParams.StiffTypes.trapezoid:
						if (base.ThisData.Stiffeners.trapezoidStiff.subType == 0 || base.ThisData.Stiffeners.trapezoidStiff.subType == StiffParams.SubTypes.Variant1)
						{
							wsUsed = false;
						}
						break;
					}
					break;
				}
			}
			// weldsWithoutStiffener overrides both lsUsed and wsUsed, so welds with no stiffener always
			// blanks and disables ls and ws.
			lsLabel.Enabled = (weldsWithoutStiffener ? false : lsUsed);
			lsIndexLabel.Enabled = (weldsWithoutStiffener ? false : lsUsed);
			// In each group, OnDisableAction is assigned before Enabled, so the blank-or-keep rule
			// is already in place when the box is switched off.
			lsEditBox.OnDisableAction = ((weldsWithoutStiffener || !lsUsed) ? Autodesk.REX.Controls.Common.EOnDisable.EmptyText : Autodesk.REX.Controls.Common.EOnDisable.KeepValue);
			lsEditBox.Enabled = (weldsWithoutStiffener ? false : lsUsed);
			wsLabel.Enabled = (weldsWithoutStiffener ? false : wsUsed);
			wsIndexLabel.Enabled = (weldsWithoutStiffener ? false : wsUsed);
			wsEditBox.OnDisableAction = ((weldsWithoutStiffener || !wsUsed) ? Autodesk.REX.Controls.Common.EOnDisable.EmptyText : Autodesk.REX.Controls.Common.EOnDisable.KeepValue);
			wsEditBox.Enabled = (weldsWithoutStiffener ? false : wsUsed);
		}

		/// <summary>
		/// Runs for user picks and for every programmatic SelectedIndex change made by the combo
		/// initializers. It stores the index by stiffType and then refreshes the dependent views.
		/// </summary>
		private void TypeComboBoxImage_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The handler is attached only to typeComboBoxImage, so sender is that combo, and
			// comboBox and typeComboBoxImage refer to the same object.
			ImageComboBox comboBox = sender as ImageComboBox;
			switch (base.ThisData.BaseStiffTypes.stiffType)
			{
			case BaseStiffTypesParams.StiffTypes.none:
				base.ThisData.BaseStiffTypes.pinnComplStiffType = BaseStiffTypesParams.PinnComplStiffTypes.none;
				break;
			case BaseStiffTypesParams.StiffTypes.simple:
				switch (base.ThisData.BaseStiffTypes.pinnCompl)
				{
				case BaseStiffTypesParams.PinnCompls.none:
					// The index is cast straight to the subtype enum, so item 3 becomes
					// (StiffParams.SubTypes)3. The combo order must therefore match the enum
					// order.
					base.ThisData.Stiffeners.simpleStiff.subType = (StiffParams.SubTypes)comboBox.SelectedIndex;
					base.ThisData.BaseStiffTypes.pinnComplStiffType = BaseStiffTypesParams.PinnComplStiffTypes.none;
					break;
				case BaseStiffTypesParams.PinnCompls.welds:
					base.ThisData.BaseStiffTypes.pinnComplStiffType = (BaseStiffTypesParams.PinnComplStiffTypes)typeComboBoxImage.SelectedIndex;
					break;
				case BaseStiffTypesParams.PinnCompls.angles:
					base.ThisData.BaseStiffTypes.pinnComplStiffType = BaseStiffTypesParams.PinnComplStiffTypes.none;
					break;
				}
				break;
			case BaseStiffTypesParams.StiffTypes.trapezoid:
				base.ThisData.Stiffeners.trapezoidStiff.subType = (StiffParams.SubTypes)comboBox.SelectedIndex;
				break;
			// Complex stores nothing, so its combo choice is not persisted by this handler.
			case BaseStiffTypesParams.StiffTypes.complex:
				break;
			}
			// The picture and the enabled states are refreshed after the write above, so they read
			// the newly stored subtype.
			SetProperPicture();
			RefreshProperControls();
			base.ThisMainExtension.Anchorage.RefreshAll();
			bool pinned = false;
			JointCodeNumber jointCodeNumber = JointCodeNumber.EURO;
			// On the Robot path the joint kind comes from the Robot factory, and the welds editor
			// is refreshed only under JointCodeNumber.EURO or CM66. Otherwise columnBaseType
			// decides, and any code qualifies.
			if (base.IsRobotContext)
			{
				pinned = (base.ThisMainExtension.RobotFactoryAccess.GetJointKind() == ColumnBaseConnection.JointKind.Pinned);
				jointCodeNumber = base.ThisData.Global.code;
				if (pinned && BaseStiffTypesParams.PinnCompls.welds == base.ThisData.BaseStiffTypes.pinnCompl && (JointCodeNumber.EURO == jointCodeNumber || JointCodeNumber.CM66 == jointCodeNumber))
				{
					base.ThisMainExtension.Welds.RefreshStiffenerState();
				}
			}
			else
			{
				pinned = (base.ThisData.Global.columnBaseType == ColumnBaseType.PINNED);
				jointCodeNumber = base.ThisData.Global.code;
				if (pinned && BaseStiffTypesParams.PinnCompls.welds == base.ThisData.BaseStiffTypes.pinnCompl)
				{
					base.ThisMainExtension.Welds.RefreshStiffenerState();
				}
			}
		}

		/// <summary>
		/// Rebuilds the I-section list. At most one of the four upper-plate/stiffType blocks
		/// matches, and under CM66/EURO the list is then rebuilt from scratch. Complex outside
		/// CM66/EURO matches no block and keeps the previous list.
		/// </summary>
		private void FillComboForISection()
		{
			if (base.ThisData.BaseStiffTypes.isUpperPlate && base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop1());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop2());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop3());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop4());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimpleTop7());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
			if (base.ThisData.BaseStiffTypes.isUpperPlate && base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop1());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop2());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop3());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop4());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop7());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoidTop8());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int j = 0; j < stiffTypeImageList.Images.Count; j++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(j));
				}
			}
			if (!base.ThisData.BaseStiffTypes.isUpperPlate && base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple1());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple2());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple3());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple4());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple7());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
			if (!base.ThisData.BaseStiffTypes.isUpperPlate && base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid1());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid2());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid3());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid4());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid7());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid8());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
			// Replaces whatever the blocks above built. Under these codes the list depends on the
			// joint kind instead of the upper plate.
			if (base.ThisData.Global.code == JointCodeNumber.CM66 || base.ThisData.Global.code == JointCodeNumber.EURO)
			{
				stiffTypeImageList.Images.Clear();
				// When IsInterfaceType4 is set, fixedJoint and pinnedJoint are taken from the
				// Robot factory's joint kind; otherwise they come from columnBaseType.
				bool fixedJoint = (!base.ThisMainExtension.IsInterfaceType4) ? (base.ThisData.Global.columnBaseType == ColumnBaseType.FIXED) : (ColumnBaseConnection.JointKind.Fixed == ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetJointKind());
				bool pinnedJoint = (!base.ThisMainExtension.IsInterfaceType4) ? (base.ThisData.Global.columnBaseType == ColumnBaseType.PINNED) : (ColumnBaseConnection.JointKind.Pinned == ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetJointKind());
				if (fixedJoint)
				{
					switch (base.ThisData.BaseStiffTypes.stiffType)
					{
					case BaseStiffTypesParams.StiffTypes.simple:
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfISimple1());
						break;
					case BaseStiffTypesParams.StiffTypes.trapezoid:
						// Only four trapezoid images are offered here, so combo index 2 shows the
						// fourth trapezoid picture, not the third.
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid1());
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid2());
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid4());
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfITrapezoid6());
						break;
					case BaseStiffTypesParams.StiffTypes.complex:
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfIBracket1());
						break;
					}
				}
				else if (pinnedJoint && base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds)
				{
					// A joint that is neither fixed nor pinned-with-welds gets no images at all.
					// The combo is cleared, and the initializer then returns early on the empty
					// list.
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded1());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded2());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded3());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded4());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded5());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded6());
				}
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
			// Runs for every code. Only the code-independent Query handler acts on this key.
			Query("I_AdditionalComboRevitInitialize");
		}

		/// <summary>
		/// Appends the six welded images only for a pinned base with welds and a simple stiffener.
		/// Items continue numbering from the current count, so after seven simple images the welded
		/// ones are indices 7 to 12.
		/// </summary>
		private void AddWeldedItemsForISection()
		{
			if (base.ThisData.Global.columnBaseType == ColumnBaseType.PINNED && base.ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds && base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
			{
				int count = stiffTypeImageList.Images.Count;
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded1());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded2());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded3());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded4());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfIWelded6());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				// count doubles as the new item index, which keeps each ImageComboItem pointing at
				// the image just appended.
				for (; count < stiffTypeImageList.Images.Count; count++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(count));
				}
			}
		}

		/// <summary>
		/// Fixed bases and the EN 2004/PN codes get O1 to O4, or three top images when there is an
		/// upper plate. Any other code for a pinned base falls to the CM66/EURO list, which ends
		/// with the no-wedge image. A pinned base with a code outside both groups keeps the
		/// previous list.
		/// </summary>
		private void FillComboForOSection()
		{
			if (base.ThisData.Global.columnBaseType == ColumnBaseType.FIXED || base.ThisData.Global.code == JointCodeNumber.EURO2004 || base.ThisData.Global.code == JointCodeNumber.EURO2004_POL || base.ThisData.Global.code == JointCodeNumber.EURO2004_FRA || base.ThisData.Global.code == JointCodeNumber.PN03200)
			{
				if (!base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					stiffTypeImageList.Images.Clear();
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfO1());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfO2());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfO3());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfO4());
					typeComboBoxImage.SetImageList(stiffTypeImageList);
					typeComboBoxImage.Items.Clear();
					for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
					{
						typeComboBoxImage.Items.Add(new ImageComboItem(i));
					}
				}
				if (base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					stiffTypeImageList.Images.Clear();
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfOTop1());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfOTop2());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfOTop3());
					typeComboBoxImage.SetImageList(stiffTypeImageList);
					typeComboBoxImage.Items.Clear();
					for (int j = 0; j < stiffTypeImageList.Images.Count; j++)
					{
						typeComboBoxImage.Items.Add(new ImageComboItem(j));
					}
				}
			}
			else if (base.ThisData.Global.code == JointCodeNumber.CM66 || base.ThisData.Global.code == JointCodeNumber.EURO)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO7());
				stiffTypeImageList.Images.Add(Resources.ComboWedgeNo());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
			// Runs after either branch. Only the code-independent Query handler acts on this key.
			Query("O_AdditionalComboRevitInitialize");
		}

		/// <summary>
		/// Appends O5 to O7 for pinned joints outside 514 and 515, whose list already holds them.
		/// This can follow the O1 to O4 list, since non-514/515
		/// codes take the first branch of FillComboForOSection.
		/// </summary>
		private void AddPinnedItemsForOSection()
		{
			if (base.ThisData.Global.columnBaseType == ColumnBaseType.PINNED && base.ThisData.Global.code != JointCodeNumber.CM66 && base.ThisData.Global.code != JointCodeNumber.EURO)
			{
				// The count is taken before appending, so with the four O1 to O4 images already
				// listed the new items become 4, 5 and 6.
				int count = stiffTypeImageList.Images.Count;
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO5());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO6());
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfO7());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				for (; count < stiffTypeImageList.Images.Count; count++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(count));
				}
			}
		}

		private void FillComboForRSection()
		{
			if (base.ThisData.Global.columnBaseType == ColumnBaseType.FIXED || base.ThisData.Global.code == JointCodeNumber.EURO2004_FRA || base.ThisData.Global.code == JointCodeNumber.EURO2004_POL || base.ThisData.Global.code == JointCodeNumber.EURO2004 || base.ThisData.Global.code == JointCodeNumber.PN03200)
			{
				if (!base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					stiffTypeImageList.Images.Clear();
					switch (base.ThisData.BaseStiffTypes.stiffType)
					{
					case BaseStiffTypesParams.StiffTypes.simple:
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfR1());
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfR4());
						break;
					case BaseStiffTypesParams.StiffTypes.trapezoid:
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfR2());
						stiffTypeImageList.Images.Add(Resources.ComboStiffProfR3());
						break;
					}
					typeComboBoxImage.SetImageList(stiffTypeImageList);
					typeComboBoxImage.Items.Clear();
					for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
					{
						typeComboBoxImage.Items.Add(new ImageComboItem(i));
					}
				}
				if (base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					stiffTypeImageList.Images.Clear();
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfRTop1());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfRTop2());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfRTop3());
					stiffTypeImageList.Images.Add(Resources.ComboStiffProfRTop4());
					typeComboBoxImage.SetImageList(stiffTypeImageList);
					typeComboBoxImage.Items.Clear();
					for (int j = 0; j < stiffTypeImageList.Images.Count; j++)
					{
						typeComboBoxImage.Items.Add(new ImageComboItem(j));
					}
				}
			}
			else if (base.ThisData.Global.code == JointCodeNumber.CM66 || base.ThisData.Global.code == JointCodeNumber.EURO)
			{
				stiffTypeImageList.Images.Clear();
				stiffTypeImageList.Images.Add(Resources.ComboStiffProfR5());
				// Under CM66/EURO, R sections offer only R5 plus the no-wedge image, so index 1 is
				// the no-wedge choice.
				stiffTypeImageList.Images.Add(Resources.ComboWedgeNo());
				typeComboBoxImage.SetImageList(stiffTypeImageList);
				typeComboBoxImage.Items.Clear();
				for (int i = 0; i < stiffTypeImageList.Images.Count; i++)
				{
					typeComboBoxImage.Items.Add(new ImageComboItem(i));
				}
			}
		}

		private void SetProperPicture()
		{
			Query("SetProperPicture");
		}

		/// <summary>
		/// Any columnBaseType other than FIXED is drawn with the pinned pictures.
		/// </summary>
		private void SetProperPictureCodeIndependent()
		{
			if (base.ThisData.Global.columnBaseType == ColumnBaseType.FIXED)
			{
				SetFixedPicture();
			}
			else
			{
				SetPinnedPicture();
			}
		}

		private void SetPinnedPicture()
		{
			int simpleStiff;
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			case SectionShapeTypeParams.SectionShapeType.O:
				switch (base.ThisData.Stiffeners.simpleStiff.subType)
				{
				case StiffParams.SubTypes.Variant0:
					pictureBox.Image = Resources.BmpStiffO1();
					break;
				case StiffParams.SubTypes.Variant1:
					pictureBox.Image = Resources.BmpStiffO3();
					break;
				case StiffParams.SubTypes.Variant2:
					pictureBox.Image = Resources.BmpStiffO2();
					break;
				case StiffParams.SubTypes.Variant3:
					pictureBox.Image = Resources.BmpStiffO4();
					break;
				default:
					pictureBox.Image = Resources.BmpStiffO1();
					break;
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.I:
				simpleStiff = (int)base.ThisData.BaseStiffTypes.pinnComplStiffType;
				switch (simpleStiff)
				{
				case 0:
					pictureBox.Image = Resources.BmpStiffISimple1();
					break;
				case 7:
					pictureBox.Image = Resources.BmpStiffCm66LRdiag();
					break;
				case 1:
					pictureBox.Image = Resources.BmpStiffISimple2();
					break;
				case 8:
					pictureBox.Image = Resources.BmpStiffCm66Ldiag();
					break;
				case 2:
					pictureBox.Image = Resources.BmpStiffISimple1();
					break;
				case 9:
					pictureBox.Image = Resources.BmpStiffCm66Rdiag();
					break;
				case 3:
					pictureBox.Image = Resources.BmpStiffISimple3();
					break;
				case 10:
					pictureBox.Image = Resources.BmpStiffCm66LRi();
					break;
				case 4:
					pictureBox.Image = Resources.BmpStiffISimple1();
					break;
				case 11:
					pictureBox.Image = Resources.BmpStiffCm66Ri();
					break;
				case 5:
					pictureBox.Image = Resources.BmpStiffISimple2();
					break;
				case 12:
					pictureBox.Image = Resources.BmpStiffCm66Li();
					break;
				case 6:
					pictureBox.Image = Resources.BmpStiffISimple3();
					break;
				case 13:
					pictureBox.Image = Resources.BmpStiffCm66None();
					break;
				default:
					pictureBox.Image = Resources.BmpStiffISimple1();
					break;
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				break;
			}
		}

		private void SetFixedPicture()
		{
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			default:
				return;
			case SectionShapeTypeParams.SectionShapeType.O:
				switch (base.ThisData.Stiffeners.simpleStiff.subType)
				{
				case StiffParams.SubTypes.Variant0:
					pictureBox.Image = Resources.BmpStiffO1();
					break;
				case StiffParams.SubTypes.Variant1:
					pictureBox.Image = Resources.BmpStiffO3();
					break;
				case StiffParams.SubTypes.Variant2:
					pictureBox.Image = Resources.BmpStiffO2();
					break;
				case StiffParams.SubTypes.Variant3:
					pictureBox.Image = Resources.BmpStiffO4();
					break;
				default:
					pictureBox.Image = Resources.BmpStiffO1();
					break;
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.I:
				// An upper plate overrides the subtype and always shows the plate bitmap.
				// Otherwise subtypes split into two pictures, so Variant4 shows
				// BmpStiffITrapezoid2.
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid)
				{
					if (base.ThisData.BaseStiffTypes.isUpperPlate)
					{
						pictureBox.Image = Resources.BmpStiffITrapezoidPlate();
						break;
					}
					switch (base.ThisData.Stiffeners.trapezoidStiff.subType)
					{
					case StiffParams.SubTypes.Variant0:
					case StiffParams.SubTypes.Variant2:
					case StiffParams.SubTypes.Variant3:
					case StiffParams.SubTypes.Variant6:
						pictureBox.Image = Resources.BmpStiffITrapezoid1();
						break;
					case StiffParams.SubTypes.Variant1:
					case StiffParams.SubTypes.Variant4:
					case StiffParams.SubTypes.Variant5:
					case StiffParams.SubTypes.Variant7:
						pictureBox.Image = Resources.BmpStiffITrapezoid2();
						break;
					default:
						pictureBox.Image = Resources.BmpStiffITrapezoid1();
						break;
					}
					break;
				}
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					if (base.ThisData.BaseStiffTypes.isUpperPlate)
					{
						pictureBox.Image = Resources.BmpStiffISimplePlate();
						break;
					}
					switch (base.ThisData.Stiffeners.simpleStiff.subType)
					{
					case StiffParams.SubTypes.Variant0:
					case StiffParams.SubTypes.Variant2:
					case StiffParams.SubTypes.Variant4:
						pictureBox.Image = Resources.BmpStiffISimple1();
						break;
					case StiffParams.SubTypes.Variant1:
					case StiffParams.SubTypes.Variant5:
						pictureBox.Image = Resources.BmpStiffISimple2();
						break;
					case StiffParams.SubTypes.Variant3:
					case StiffParams.SubTypes.Variant6:
						pictureBox.Image = Resources.BmpStiffISimple3();
						break;
					default:
						pictureBox.Image = Resources.BmpStiffISimple1();
						break;
					}
					break;
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					// Simple R with subtype 0, Variant1 or Variant2 shows BmpStiffR2, and other
					// simple subtypes leave the picture as it was. Any non-simple type shows
					// BmpStiffR1.
					if (base.ThisData.Stiffeners.simpleStiff.subType == 0 || base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant1 || base.ThisData.Stiffeners.simpleStiff.subType == StiffParams.SubTypes.Variant2)
					{
						pictureBox.Image = Resources.BmpStiffR2();
					}
				}
				else
				{
					pictureBox.Image = Resources.BmpStiffR1();
				}
				break;
			}
		}

		/// <summary>
		/// Asks the Robot factory for the joint kind, then picks a picture routine from the kind
		/// and the code. A kind or code outside these combinations leaves the picture unchanged.
		/// </summary>
		private void SetProperPictureRobot()
		{
			bool fixedJoint = ColumnBaseConnection.JointKind.Fixed == ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetJointKind();
			bool pinnedJoint = ColumnBaseConnection.JointKind.Pinned == ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetJointKind();
			if (fixedJoint)
			{
				if (base.ThisData.Global.code == JointCodeNumber.EURO2004 || base.ThisData.Global.code == JointCodeNumber.EURO2004_POL || base.ThisData.Global.code == JointCodeNumber.EURO2004_FRA || base.ThisData.Global.code == JointCodeNumber.PN03200)
				{
					SetPictureRobotGeneral();
				}
				else if (base.ThisData.Global.code == JointCodeNumber.EURO || base.ThisData.Global.code == JointCodeNumber.CM66)
				{
					SetFixedPictureRobotAisc();
				}
			}
			else if (pinnedJoint && (base.ThisData.Global.code == JointCodeNumber.EURO2004 || base.ThisData.Global.code == JointCodeNumber.EURO2004_FRA || base.ThisData.Global.code == JointCodeNumber.EURO2004_POL || base.ThisData.Global.code == JointCodeNumber.PN03200))
			{
				SetPictureRobotGeneral();
			}
			else if (pinnedJoint && (base.ThisData.Global.code == JointCodeNumber.EURO || base.ThisData.Global.code == JointCodeNumber.CM66))
			{
				SetPinnedPictureRobotAisc();
			}
		}

		private void SetPictureRobotGeneral()
		{
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			default:
				return;
			case SectionShapeTypeParams.SectionShapeType.I:
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple && !base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					pictureBox.Image = Resources.BmpStiffISimple3();
				}
				else if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple && base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					pictureBox.Image = Resources.BmpStiffISimplePlate();
				}
				else if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid && !base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					pictureBox.Image = Resources.BmpStiffITrapezoid1();
				}
				else if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid && base.ThisData.BaseStiffTypes.isUpperPlate)
				{
					pictureBox.Image = Resources.BmpStiffITrapezoidPlate();
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.O:
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					switch (base.ThisData.Stiffeners.simpleStiff.subType)
					{
					case StiffParams.SubTypes.Variant0:
						pictureBox.Image = Resources.BmpStiffO1();
						break;
					case StiffParams.SubTypes.Variant1:
						pictureBox.Image = Resources.BmpStiffO3();
						break;
					case StiffParams.SubTypes.Variant2:
						// Variant2 uses the Pn90 bitmap on this path, where the code-independent
						// and AISC routines use BmpStiffO2.
						pictureBox.Image = Resources.BmpStiffO2Pn90();
						break;
					case StiffParams.SubTypes.Variant3:
						pictureBox.Image = Resources.BmpStiffO4();
						break;
					}
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				// For R sections, subtype 0 shows BmpStiffR3 and any other simple subtype shows
				// BmpStiffR2Pn90. Complex leaves the picture unchanged.
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					if (base.ThisData.Stiffeners.simpleStiff.subType == 0)
					{
						pictureBox.Image = Resources.BmpStiffR3();
					}
					else
					{
						pictureBox.Image = Resources.BmpStiffR2Pn90();
					}
				}
				else if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.trapezoid)
				{
					pictureBox.Image = Resources.BmpStiffR1();
				}
				break;
			}
		}

		private void SetFixedPictureRobotAisc()
		{
			switch (base.ThisData.SectionShapeType.sectionShapeType)
			{
			default:
				return;
			case SectionShapeTypeParams.SectionShapeType.I:
				switch (base.ThisData.BaseStiffTypes.stiffType)
				{
				default:
					return;
				case BaseStiffTypesParams.StiffTypes.simple:
					pictureBox.Image = Resources.BmpStiffISimple1();
					break;
				case BaseStiffTypesParams.StiffTypes.trapezoid:
					pictureBox.Image = Resources.BmpStiffITrapezoid1();
					break;
				case BaseStiffTypesParams.StiffTypes.complex:
					pictureBox.Image = Resources.BmpStiffITrapezoidPlate();
					break;
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.O:
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					switch (base.ThisData.Stiffeners.simpleStiff.subType)
					{
					case StiffParams.SubTypes.Variant0:
						pictureBox.Image = Resources.BmpStiffO1();
						break;
					case StiffParams.SubTypes.Variant1:
						pictureBox.Image = Resources.BmpStiffO3();
						break;
					case StiffParams.SubTypes.Variant2:
						pictureBox.Image = Resources.BmpStiffO2();
						break;
					case StiffParams.SubTypes.Variant3:
						pictureBox.Image = Resources.BmpStiffO4();
						break;
					}
				}
				break;
			case SectionShapeTypeParams.SectionShapeType.R:
				if (base.ThisData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.simple)
				{
					if (base.ThisData.Stiffeners.simpleStiff.subType == 0)
					{
						pictureBox.Image = Resources.BmpStiffR3();
					}
					else
					{
						pictureBox.Image = Resources.BmpStiffR2();
					}
				}
				else
				{
					pictureBox.Image = Resources.BmpStiffR1();
				}
				break;
			}
		}

		/// <summary>
		/// Ignores section shape and stiffType. Each pair of enum members shares one bitmap, and
		/// every other value, none included, shows BmpStiffCm66None.
		/// </summary>
		private void SetPinnedPictureRobotAisc()
		{
			switch (base.ThisData.BaseStiffTypes.pinnComplStiffType)
			{
			case BaseStiffTypesParams.PinnComplStiffTypes.LRdiag:
			case BaseStiffTypesParams.PinnComplStiffTypes.LRdiagCM66:
				pictureBox.Image = Resources.BmpStiffCm66LRdiag();
				break;
			case BaseStiffTypesParams.PinnComplStiffTypes.Ldiag:
			case BaseStiffTypesParams.PinnComplStiffTypes.LdiagCM66:
				pictureBox.Image = Resources.BmpStiffCm66Ldiag();
				break;
			case BaseStiffTypesParams.PinnComplStiffTypes.Rdiag:
			case BaseStiffTypesParams.PinnComplStiffTypes.RdiagCM66:
				pictureBox.Image = Resources.BmpStiffCm66Rdiag();
				break;
			case BaseStiffTypesParams.PinnComplStiffTypes.LRI:
			case BaseStiffTypesParams.PinnComplStiffTypes.LRICM66:
				pictureBox.Image = Resources.BmpStiffCm66LRi();
				break;
			case BaseStiffTypesParams.PinnComplStiffTypes.RI:
			case BaseStiffTypesParams.PinnComplStiffTypes.RICM66:
				pictureBox.Image = Resources.BmpStiffCm66Ri();
				break;
			case BaseStiffTypesParams.PinnComplStiffTypes.LI:
			case BaseStiffTypesParams.PinnComplStiffTypes.LICM66:
				pictureBox.Image = Resources.BmpStiffCm66Li();
				break;
			default:
				pictureBox.Image = Resources.BmpStiffCm66None();
				break;
			}
		}
	}
}
