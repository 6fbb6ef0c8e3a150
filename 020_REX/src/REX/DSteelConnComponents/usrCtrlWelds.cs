/*
 * Drives a panel for weld sizes in a steel connection. Five edit boxes hold dimension values for
 * the plate, angle and stiffener welds, and two radio buttons pick the weld type between the plate
 * and the main member. The host is expected to call SetLayout once to register unit handling,
 * SetDialog to load the weld values into the controls, and SetData to write the edited values back
 * to the weld parameters. The plate, angle and stiffener settings decide which boxes are enabled
 * and which of the supplied image names is shown in the shared picture box. The isUpdating flag
 * keeps event handlers idle while SetDialog fills the controls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using LayoutHelpers;
using REX.Common;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using REX.Common.Robot.Tools;
using REX.DSteelConnBeamData;

namespace REX.DSteelConnComponents
{
	public class UsrCtrlWelds : REXExtensionControl, RassExtensionDialInterface
	{
		private Data data;
		/// <summary>
		/// Unit and value manager taken from the extension, used to put base-unit values into the
		/// edit boxes and to read them back.
		/// </summary>
		private REXDFM dfm;
		/// <summary>
		/// Resource names looked up by index in UpdatePicture; indices 0 to 8 are used, so at least
		/// nine entries are required.
		/// </summary>
		private string[] images;
		private Data.WeldsParams welds;
		private Data.PlateParams plate;
		private Data.AngleParams angle;
		private PictureBox picture;
		private ResourceManager resourceManager;
		/// <summary>
		/// True while SetDialog fills the controls, so the CheckedChanged and VisibleChanged
		/// handlers neither overwrite welds nor refresh midway.
		/// </summary>
		private bool isUpdating;
		/// <summary>
		/// Selects whether the left or the right stiffener type is read when only a stiffener is
		/// present.
		/// </summary>
		private bool isLeft;
		private string mainText;
		private string mainToAngleText;
		private IContainer components;
		private GroupBox weldsPlateGroupBox;
		private GroupBox weldsAnglesGroupBox;
		private GroupBox weldsStiffenerGroupBox;
		private Label weldPlateBeamLabel;
		private REXEditBox apbEditBox;
		private REXIndexLabel apbIndexLabel;
		private REXIndexLabel aabIndexLabel;
		private REXIndexLabel agaIndexLabel;
		private Label weldAngleBeamLabel;
		private Label weldMainAngleLabel;
		private REXEditBox aabEditBox;
		private REXEditBox agaEditBox;
		private REXEditBox asbEditBox;
		private Label weldStiffBeamLabel;
		private REXIndexLabel asbIndexLabel;
		private REXIndexLabel agpIndexLabel;
		private REXEditBox agpEditBox;
		private RadioButton filletWeldRadioButton;
		private RadioButton buttWeldRadioButton;
		private Label girderLabel;

		public UsrCtrlWelds()
		{
			InitializeComponent();
		}

		internal UsrCtrlWelds(REXExtension Ext, PictureBox pict, string[] img, Data.WeldsParams welds, ref Data data, Data.PlateParams plate, Data.AngleParams angle, bool isLeft, ResourceManager ResourceManager, string mainText, string mainToAngleText)
			: base(Ext)
		{
			InitializeComponent();
			dfm = ThisExtension.DFM;
			this.data = data;
			this.isLeft = isLeft;
			resourceManager = ResourceManager;
			this.mainText = mainText;
			this.mainToAngleText = mainToAngleText;
			images = img;
			this.welds = welds;
			this.plate = plate;
			this.angle = angle;
			picture = pict;
		}

		public void SetLayout()
		{
			LayoutHelper.ApplyLayout(ThisExtension, this);
			// Each edit box is registered as a connection dimension and then given a minimum of
			// 1E-12 in base units.
			dfm.AddUnitObject(apbEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(aabEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(agaEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(asbEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(agpEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.SetBaseMinValue(apbEditBox, true, 1E-12);
			dfm.SetBaseMinValue(aabEditBox, true, 1E-12);
			dfm.SetBaseMinValue(agaEditBox, true, 1E-12);
			dfm.SetBaseMinValue(asbEditBox, true, 1E-12);
			dfm.SetBaseMinValue(agpEditBox, true, 1E-12);
			girderLabel.Text = mainText;
			weldMainAngleLabel.Text = mainToAngleText;
			// For b2c connections the plate and angle index labels get their own text; other
			// connection types keep the resource text.
			if (data.Global.connectionType == Data.GlobalParams.ConnectionType.b2c)
			{
				agpIndexLabel.Text = "a{cp} =";
				agaIndexLabel.Text = "a{ca} =";
			}
		}

		public void SetDialog()
		{
			// The Checked assignments below raise CheckedChanged, and this flag makes those
			// handlers return without touching welds. Picture and enable state are refreshed only
			// after all values are loaded.
			isUpdating = true;
			dfm.SetDataBase(apbEditBox, welds.plateBeam);
			dfm.SetDataBase(aabEditBox, welds.angleBeam);
			dfm.SetDataBase(agaEditBox, welds.mainAngle);
			dfm.SetDataBase(asbEditBox, welds.stiffBeam);
			dfm.SetDataBase(agpEditBox, welds.mainPlate);
			buttWeldRadioButton.Checked = welds.mainPlateType == Data.WeldType.butt;
			filletWeldRadioButton.Checked = welds.mainPlateType == Data.WeldType.fillet;
			UpdatePicture();
			UpdateControls();
			isUpdating = false;
		}

		public void SetData()
		{
			welds.plateBeam = dfm.GetDataBase(apbEditBox);
			welds.angleBeam = dfm.GetDataBase(aabEditBox);
			welds.mainAngle = dfm.GetDataBase(agaEditBox);
			welds.stiffBeam = dfm.GetDataBase(asbEditBox);
			welds.mainPlate = dfm.GetDataBase(agpEditBox);
			// Any state other than butt checked, including neither button checked, is stored as
			// fillet.
			welds.mainPlateType = (buttWeldRadioButton.Checked ? Data.WeldType.butt : Data.WeldType.fillet);
		}

		public void EnableControls(bool enable)
		{
			weldsPlateGroupBox.Enabled = enable;
			weldsAnglesGroupBox.Enabled = enable;
			weldsStiffenerGroupBox.Enabled = enable;
		}

		private void EnablePlateWelds(bool plateExists, bool plateWelded)
		{
			weldsPlateGroupBox.Enabled = plateExists;
			agpEditBox.Enabled = plateExists;
			// The agp box is cleared when disabled only if no plate exists; apb also needs the
			// plate welded to the beam to keep its text.
			agpEditBox.OnDisableAction = ((!plateExists) ? EOnDisable.Clear : EOnDisable.LeaveText);
			apbEditBox.Enabled = plateExists && plateWelded;
			apbEditBox.OnDisableAction = ((!plateExists || !plateWelded) ? EOnDisable.Clear : EOnDisable.LeaveText);
		}

		private void EnableAngleWelds(bool angleExists, bool mainWelded, bool beamWelded)
		{
			weldsAnglesGroupBox.Enabled = angleExists;
			agaEditBox.OnDisableAction = ((angleExists && mainWelded) ? EOnDisable.LeaveText : EOnDisable.Clear);
			agaEditBox.Enabled = angleExists && mainWelded;
			aabEditBox.OnDisableAction = ((angleExists && beamWelded) ? EOnDisable.LeaveText : EOnDisable.Clear);
			aabEditBox.Enabled = angleExists && beamWelded;
		}

		private void EnableStiffenerWelds(bool stiffExists)
		{
			weldsStiffenerGroupBox.Enabled = stiffExists;
			// Only the group box is toggled here, so the asb box's enable state follows its group.
			asbEditBox.OnDisableAction = ((!stiffExists) ? EOnDisable.Clear : EOnDisable.LeaveText);
		}

		private void UpdateControls()
		{
			EnablePlateWelds(plate.exist, plate.joint2beam == Data.FixType.welded);
			EnableAngleWelds(angle.exist, angle.joint2main == Data.FixType.welded, angle.joint2beam == Data.FixType.welded);
			// The stiffener group is used only for b2g connections and is hidden for every other
			// type.
			if (data.Global.connectionType == Data.GlobalParams.ConnectionType.b2g)
			{
				EnableStiffenerWelds(data.Selection.stiff);
			}
			else
			{
				weldsStiffenerGroupBox.Visible = false;
			}
		}

		private void UpdatePicture()
		{
			// Later checks overwrite earlier ones, so if both an angle and a plate exist, the
			// plate image wins. If no case matches, the previous image stays.
			if (angle.exist)
			{
				// Angle images: 4 when the joint to the beam is fixed_s (checked first), else 5
				// when the joint to the main member is fixed_s, else 6.
				if (angle.joint2beam == Data.FixType.fixed_s)
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[4]);
				}
				else if (angle.joint2main == Data.FixType.fixed_s)
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[5]);
				}
				else
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[6]);
				}
			}
			if (plate.exist)
			{
				if (plate.joint2beam == Data.FixType.fixed_s)
				{
					// Plate images: 0 or 1 when mainPlateType has the underlying value 0, else 2
					// or 3; the lower index of each pair is the fixed_s-to-beam case. Example: a
					// plate not fixed_s with a non-zero weld type gives images[3].
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[((welds.mainPlateType != 0) ? 2 : 0)]);
				}
				else
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[((welds.mainPlateType != 0) ? 3 : 1)]);
				}
			}
			// Stiffener-only case: 7 for a short_s stiffener on this side, 8 otherwise.
			if (!angle.exist && !plate.exist && data.Selection.stiff)
			{
				if (isLeft)
				{
					if (data.Selection.stiffLeft == Data.SelectionParams.StiffType.short_s)
					{
						picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[7]);
					}
					else
					{
						picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[8]);
					}
				}
				else if (data.Selection.stiffRight == Data.SelectionParams.StiffType.short_s)
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[7]);
				}
				else
				{
					picture.BackgroundImage = (Bitmap)resourceManager.GetObject(images[8]);
				}
			}
		}

		private void ButtWeldRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			if (!isUpdating)
			{
				RadioButton radioButton = (RadioButton)sender;
				// Both buttons fire on each switch, the unchecked one included. Each handler maps
				// its own state to a type, so both events end on the same value. Example:
				// switching to butt, fillet unchecked gives butt and butt checked gives butt.
				welds.mainPlateType = ((!radioButton.Checked) ? Data.WeldType.fillet : Data.WeldType.butt);
				UpdatePicture();
			}
		}

		private void FilletWeldRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			if (!isUpdating)
			{
				RadioButton radioButton = (RadioButton)sender;
				welds.mainPlateType = ((!radioButton.Checked) ? Data.WeldType.butt : Data.WeldType.fillet);
				UpdatePicture();
			}
		}

		private void UsrCtrlWelds_VisibleChanged(object sender, EventArgs e)
		{
			// Re-reads plate, angle and stiffener settings each time visibility changes, so the
			// picture and enable state match them.
			if (!isUpdating)
			{
				UpdatePicture();
				UpdateControls();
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
		/// Builds the three group boxes with their edit boxes and labels, applies values from the
		/// resource file, and wires the radio-button and VisibleChanged handlers.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlWelds));
			weldsPlateGroupBox = new GroupBox();
			agpIndexLabel = new REXIndexLabel();
			agpEditBox = new REXEditBox();
			filletWeldRadioButton = new RadioButton();
			buttWeldRadioButton = new RadioButton();
			girderLabel = new Label();
			weldPlateBeamLabel = new Label();
			apbEditBox = new REXEditBox();
			apbIndexLabel = new REXIndexLabel();
			weldsAnglesGroupBox = new GroupBox();
			aabIndexLabel = new REXIndexLabel();
			agaIndexLabel = new REXIndexLabel();
			weldAngleBeamLabel = new Label();
			weldMainAngleLabel = new Label();
			aabEditBox = new REXEditBox();
			agaEditBox = new REXEditBox();
			weldsStiffenerGroupBox = new GroupBox();
			weldStiffBeamLabel = new Label();
			asbIndexLabel = new REXIndexLabel();
			asbEditBox = new REXEditBox();
			weldsPlateGroupBox.SuspendLayout();
			weldsAnglesGroupBox.SuspendLayout();
			weldsStiffenerGroupBox.SuspendLayout();
			SuspendLayout();
			weldsPlateGroupBox.Controls.Add(agpIndexLabel);
			weldsPlateGroupBox.Controls.Add(agpEditBox);
			weldsPlateGroupBox.Controls.Add(filletWeldRadioButton);
			weldsPlateGroupBox.Controls.Add(buttWeldRadioButton);
			weldsPlateGroupBox.Controls.Add(girderLabel);
			weldsPlateGroupBox.Controls.Add(weldPlateBeamLabel);
			weldsPlateGroupBox.Controls.Add(apbEditBox);
			weldsPlateGroupBox.Controls.Add(apbIndexLabel);
			resources.ApplyResources(weldsPlateGroupBox, "WeldsPlateGroupBox");
			weldsPlateGroupBox.Name = "WeldsPlateGroupBox";
			weldsPlateGroupBox.TabStop = false;
			agpIndexLabel.IndexCoeff = 0.9;
			agpIndexLabel.LeftAlign = false;
			resources.ApplyResources(agpIndexLabel, "agpIndexLabel");
			agpIndexLabel.Name = "agpIndexLabel";
			agpEditBox.BackColor = SystemColors.Window;
			agpEditBox.ColorBackgroundDisabled = Color.LightGray;
			agpEditBox.Complex = false;
			agpEditBox.ComplexSeparator = ",";
			agpEditBox.ComplexSpaceSeparator = false;
			agpEditBox.ComplexUnitOnEnd = false;
			agpEditBox.CorrectValue = "";
			agpEditBox.DataType = EControlType.Double;
			agpEditBox.Epsilon = 0.0;
			agpEditBox.InvalidCharacters = "";
			resources.ApplyResources(agpEditBox, "agpEditBox");
			agpEditBox.MaxTokens = 0;
			agpEditBox.MinTokens = 0;
			agpEditBox.Name = "agpEditBox";
			agpEditBox.OnDisableAction = EOnDisable.LeaveText;
			agpEditBox.OriginalTextOnEnter = true;
			agpEditBox.RangeMax = 0.0;
			agpEditBox.RangeMin = 0.0;
			agpEditBox.RememberCorrect = true;
			agpEditBox.RoundingFractional = EFractialRound.Decimal;
			agpEditBox.RoundingIncrement = 1E-08;
			agpEditBox.Separator = ".";
			resources.ApplyResources(filletWeldRadioButton, "FilletWeldRadioButton");
			filletWeldRadioButton.Name = "FilletWeldRadioButton";
			filletWeldRadioButton.TabStop = true;
			filletWeldRadioButton.UseVisualStyleBackColor = true;
			filletWeldRadioButton.CheckedChanged += FilletWeldRadioButton_CheckedChanged;
			resources.ApplyResources(buttWeldRadioButton, "ButtWeldRadioButton");
			buttWeldRadioButton.Name = "ButtWeldRadioButton";
			buttWeldRadioButton.TabStop = true;
			buttWeldRadioButton.UseVisualStyleBackColor = true;
			buttWeldRadioButton.CheckedChanged += ButtWeldRadioButton_CheckedChanged;
			resources.ApplyResources(girderLabel, "GirderLabel");
			girderLabel.Name = "GirderLabel";
			resources.ApplyResources(weldPlateBeamLabel, "WeldPlateBeamLabel");
			weldPlateBeamLabel.Name = "WeldPlateBeamLabel";
			apbEditBox.BackColor = SystemColors.Window;
			apbEditBox.ColorBackgroundDisabled = Color.LightGray;
			apbEditBox.Complex = false;
			apbEditBox.ComplexSeparator = ",";
			apbEditBox.ComplexSpaceSeparator = false;
			apbEditBox.ComplexUnitOnEnd = false;
			apbEditBox.CorrectValue = "";
			apbEditBox.DataType = EControlType.Double;
			apbEditBox.Epsilon = 0.0;
			apbEditBox.InvalidCharacters = "";
			resources.ApplyResources(apbEditBox, "apbEditBox");
			apbEditBox.MaxTokens = 0;
			apbEditBox.MinTokens = 0;
			apbEditBox.Name = "apbEditBox";
			apbEditBox.OnDisableAction = EOnDisable.LeaveText;
			apbEditBox.OriginalTextOnEnter = true;
			apbEditBox.RangeMax = 0.0;
			apbEditBox.RangeMin = 0.0;
			apbEditBox.RememberCorrect = true;
			apbEditBox.RoundingFractional = EFractialRound.Decimal;
			apbEditBox.RoundingIncrement = 1E-08;
			apbEditBox.Separator = ".";
			apbIndexLabel.IndexCoeff = 0.9;
			apbIndexLabel.LeftAlign = false;
			resources.ApplyResources(apbIndexLabel, "apbIndexLabel");
			apbIndexLabel.Name = "apbIndexLabel";
			weldsAnglesGroupBox.Controls.Add(aabIndexLabel);
			weldsAnglesGroupBox.Controls.Add(agaIndexLabel);
			weldsAnglesGroupBox.Controls.Add(weldAngleBeamLabel);
			weldsAnglesGroupBox.Controls.Add(weldMainAngleLabel);
			weldsAnglesGroupBox.Controls.Add(aabEditBox);
			weldsAnglesGroupBox.Controls.Add(agaEditBox);
			resources.ApplyResources(weldsAnglesGroupBox, "WeldsAnglesGroupBox");
			weldsAnglesGroupBox.Name = "WeldsAnglesGroupBox";
			weldsAnglesGroupBox.TabStop = false;
			aabIndexLabel.IndexCoeff = 0.9;
			aabIndexLabel.LeftAlign = false;
			resources.ApplyResources(aabIndexLabel, "aabIndexLabel");
			aabIndexLabel.Name = "aabIndexLabel";
			agaIndexLabel.IndexCoeff = 0.9;
			agaIndexLabel.LeftAlign = false;
			resources.ApplyResources(agaIndexLabel, "agaIndexLabel");
			agaIndexLabel.Name = "agaIndexLabel";
			resources.ApplyResources(weldAngleBeamLabel, "WeldAngleBeamLabel");
			weldAngleBeamLabel.Name = "WeldAngleBeamLabel";
			resources.ApplyResources(weldMainAngleLabel, "WeldMainAngleLabel");
			weldMainAngleLabel.Name = "WeldMainAngleLabel";
			aabEditBox.BackColor = SystemColors.Window;
			aabEditBox.ColorBackgroundDisabled = Color.LightGray;
			aabEditBox.Complex = false;
			aabEditBox.ComplexSeparator = ",";
			aabEditBox.ComplexSpaceSeparator = false;
			aabEditBox.ComplexUnitOnEnd = false;
			aabEditBox.CorrectValue = "";
			aabEditBox.DataType = EControlType.Double;
			aabEditBox.Epsilon = 0.0;
			aabEditBox.InvalidCharacters = "";
			resources.ApplyResources(aabEditBox, "aabEditBox");
			aabEditBox.MaxTokens = 0;
			aabEditBox.MinTokens = 0;
			aabEditBox.Name = "aabEditBox";
			aabEditBox.OnDisableAction = EOnDisable.LeaveText;
			aabEditBox.OriginalTextOnEnter = true;
			aabEditBox.RangeMax = 0.0;
			aabEditBox.RangeMin = 0.0;
			aabEditBox.RememberCorrect = true;
			aabEditBox.RoundingFractional = EFractialRound.Decimal;
			aabEditBox.RoundingIncrement = 1E-08;
			aabEditBox.Separator = ".";
			agaEditBox.BackColor = SystemColors.Window;
			agaEditBox.ColorBackgroundDisabled = Color.LightGray;
			agaEditBox.Complex = false;
			agaEditBox.ComplexSeparator = ",";
			agaEditBox.ComplexSpaceSeparator = false;
			agaEditBox.ComplexUnitOnEnd = false;
			agaEditBox.CorrectValue = "";
			agaEditBox.DataType = EControlType.Double;
			agaEditBox.Epsilon = 0.0;
			agaEditBox.InvalidCharacters = "";
			resources.ApplyResources(agaEditBox, "agaEditBox");
			agaEditBox.MaxTokens = 0;
			agaEditBox.MinTokens = 0;
			agaEditBox.Name = "agaEditBox";
			agaEditBox.OnDisableAction = EOnDisable.LeaveText;
			agaEditBox.OriginalTextOnEnter = true;
			agaEditBox.RangeMax = 0.0;
			agaEditBox.RangeMin = 0.0;
			agaEditBox.RememberCorrect = true;
			agaEditBox.RoundingFractional = EFractialRound.Decimal;
			agaEditBox.RoundingIncrement = 1E-08;
			agaEditBox.Separator = ".";
			weldsStiffenerGroupBox.Controls.Add(weldStiffBeamLabel);
			weldsStiffenerGroupBox.Controls.Add(asbIndexLabel);
			weldsStiffenerGroupBox.Controls.Add(asbEditBox);
			resources.ApplyResources(weldsStiffenerGroupBox, "WeldsStiffenerGroupBox");
			weldsStiffenerGroupBox.Name = "WeldsStiffenerGroupBox";
			weldsStiffenerGroupBox.TabStop = false;
			resources.ApplyResources(weldStiffBeamLabel, "WeldStiffBeamLabel");
			weldStiffBeamLabel.Name = "WeldStiffBeamLabel";
			asbIndexLabel.IndexCoeff = 0.9;
			asbIndexLabel.LeftAlign = false;
			resources.ApplyResources(asbIndexLabel, "asbIndexLabel");
			asbIndexLabel.Name = "asbIndexLabel";
			asbEditBox.BackColor = SystemColors.Window;
			asbEditBox.ColorBackgroundDisabled = Color.LightGray;
			asbEditBox.Complex = false;
			asbEditBox.ComplexSeparator = ",";
			asbEditBox.ComplexSpaceSeparator = false;
			asbEditBox.ComplexUnitOnEnd = false;
			asbEditBox.CorrectValue = "";
			asbEditBox.DataType = EControlType.Double;
			asbEditBox.Epsilon = 0.0;
			asbEditBox.InvalidCharacters = "";
			resources.ApplyResources(asbEditBox, "asbEditBox");
			asbEditBox.MaxTokens = 0;
			asbEditBox.MinTokens = 0;
			asbEditBox.Name = "asbEditBox";
			asbEditBox.OnDisableAction = EOnDisable.LeaveText;
			asbEditBox.OriginalTextOnEnter = true;
			asbEditBox.RangeMax = 0.0;
			asbEditBox.RangeMin = 0.0;
			asbEditBox.RememberCorrect = true;
			asbEditBox.RoundingFractional = EFractialRound.Decimal;
			asbEditBox.RoundingIncrement = 1E-08;
			asbEditBox.Separator = ".";
			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(weldsStiffenerGroupBox);
			Controls.Add(weldsAnglesGroupBox);
			Controls.Add(weldsPlateGroupBox);
			Name = "UsrCtrlWelds";
			VisibleChanged += UsrCtrlWelds_VisibleChanged;
			weldsPlateGroupBox.ResumeLayout(false);
			weldsPlateGroupBox.PerformLayout();
			weldsAnglesGroupBox.ResumeLayout(false);
			weldsAnglesGroupBox.PerformLayout();
			weldsStiffenerGroupBox.ResumeLayout(false);
			weldsStiffenerGroupBox.PerformLayout();
			ResumeLayout(false);
		}
	}
}
