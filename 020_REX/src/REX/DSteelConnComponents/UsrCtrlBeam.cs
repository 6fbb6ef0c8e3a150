/*
 * A WinForms control that edits one beam's connection values (upper and lower cut, cut length,
 * distance and level) and keeps them in a BeamParams object. Initialize stores the extension, the
 * beam data, the section and the shared connection data, and adds a profile sub-control unless the
 * product type is Extension. SetLayout registers the edit boxes for unit handling. SetDialog
 * copies the stored values into the boxes and sets which controls are visible, and SetData copies
 * them back. Leaving either cut box recomputes the stiffener width for this side and calls SetE1,
 * so Initialize must run before any of these.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using RobotOM;
using REX.Common;
using REX.Common.Robot.Tools;
using static REX.Common.REXUnits;
using REX.Common.Robot.Components;
using REX.Common.Robot;
using Autodesk.Common;
using Autodesk.REX.Common;
using REX.Common.Engine.Controls;

using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.DSteelConnBeamData;
using static REX.DSteelConnBeamData.Data;


namespace REX.DSteelConnComponents
{
	/// <summary>
	/// Dialog control for dssteelconn.
	/// </summary>
	public class UsrCtrlBeam : REXExtensionControl, RassExtensionDialInterface
	{
		/// <summary>
		/// Values for this beam, shown by SetDialog and written by SetData and the cut Leave
		/// handlers.
		/// </summary>
		private BeamParams iData;
		/// <summary>
		/// Data for the whole connection, read for visibility and enabling and written for
		/// stiffener width.
		/// </summary>
		private DSteelConnBeamData.Data dataAllk;
		/// <summary>
		/// True selects the right-hand stiffener, beam and selection fields; false selects the
		/// left-hand ones.
		/// </summary>
		private bool RightColumn;
		private SectionParams iSectionParams;
		private RJointProfile iRJprofile;
		private RJointConnectionInfo iRJconnInfo;
		private REXDFM dfm;
		/// <summary>
		/// Delegate stored by SetLayout(delegate) and reused by the parameterless SetLayout and by
		/// SetLayoutConditional.
		/// </summary>
		private SetDialogDelegate SetLayoutHandler;

		private IContainer components;
		private GroupBox cutsBeamGroupBox;
		private REXIndexLabel h1bIndexLabel;
		private REXEditBox cutDownEdit;
		private REXEditBox cutUoEdit;
		private REXEditBox cutLenEdit;
		private REXEditBox dsEdit;
		private REXEditBox levelEdit;
		private REXIndexLabel lbIndexLabel;
		private REXIndexLabel h2bIndexLabel;
		private Label cutLowLabel;
		private Label cutUpLabel;
		private Label lengthLabel;
		private Label lbLabel;
		private Label lbLevelLabel;
		private REXIndexLabel rbLabel;
		private REXIndexLabel rbIndexLabel;
		private Panel panel;

		public UserControlRobotElemWithLabels m_ControlProfile;

		public UsrCtrlBeam()
		{
			InitializeComponent();
		}

		/// <summary>
		/// For the Extension product type this returns before the profile control is made, so
		/// m_ControlProfile stays null; each later use of it is behind the same product-type check.
		/// </summary>
		internal void Initialize(REXExtension thisExtension, BeamParams data, SectionParams ss, DSteelConnBeamData.Data dataAll, bool isRight)
		{
			ThisExtension = thisExtension;
			iSectionParams = ss;
			iData = data;
			dfm = ThisExtension.DFM;

			dataAllk = dataAll;
			RightColumn = isRight;

			if (REXInterfaceType.Extension == ThisApplication.Context2.Product.Type)
			{
				return;
			}
			

			UserControlRobotElemWithLabels crc =
				new UserControlRobotElemWithLabels(ThisExtension, IRJointComponentType.I_CT_PROFILE);

			panel.Controls.Add(crc);
			m_ControlProfile = crc;
		}

		/// <summary>
		/// Set layout of control
		/// </summary>
		public void SetLayout()
		{
			// Until SetLayout(delegate) or SetLayoutConditional has run, this passes a null
			// handler.
			SetLayout(SetLayoutHandler);
		}

		public void SetLayout(SetDialogDelegate setDialogDelegate)
		{
			SetLayoutHandler = setDialogDelegate;
			if (REXInterfaceType.Extension != ThisExtension.ThisApplication.Context2.Product.Type)
			{
				m_ControlProfile.BindSection(iSectionParams, SetLayoutHandler);
			}
			dfm.AddUnitObject(cutDownEdit, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(cutUoEdit, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(cutLenEdit, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(dsEdit, EnumUnits.Dimensions_ConnectionDim, 1);
			dfm.AddUnitObject(levelEdit, EnumUnits.Dimensions_ConnectionDim, 1);

			// The two cuts, the cut length and the distance get a lower bound of 0; levelEdit gets
			// no bound here.
			dfm.SetBaseMinValue(cutDownEdit, true, 0);
			dfm.SetBaseMinValue(cutUoEdit, true, 0);
			dfm.SetBaseMinValue(cutLenEdit, true, 0);
			dfm.SetBaseMinValue(dsEdit, true, 0);
		}

		/// <summary>
		/// Set layout of control
		/// </summary>
		public void SetLayoutConditional(SetDialogDelegate setDialogDelegate)
		{
			// Once a handler is stored it wins over the argument, so the first handler passed in
			// stays in use.
			SetLayout(SetLayoutHandler == null ? setDialogDelegate : SetLayoutHandler);
		}

		internal void SetJointInfo(RJointProfile jp, RJointConnectionInfo conninfo)
		{
			iRJconnInfo = conninfo;
			iRJprofile = jp;
			SetDialog();
		}
        /// <summary>
        /// Initializes controls in step 2
        /// </summary>
		public void SetDialog()
		{
			if (REXInterfaceType.Extension != ThisExtension.ThisApplication.Context2.Product.Type)
			{
				m_ControlProfile.SetJointProfile(iRJprofile, iRJconnInfo);

				// A second profile is set only when there is no left beam, this is the right side
				// and the data comes from the structure, with either a column connection and a
				// flange beam or a b2g connection and a channel beam.
				if (!dataAllk.Selection.beamExistLeft && RightColumn && dataAllk.Global.isFromStructure &&
					((dataAllk.Global.connectionType == GlobalParams.ConnectionType.column &&
					dataAllk.Selection.beamType == SelectionParams.BeamType.flange ) ||
					(dataAllk.Global.connectionType == GlobalParams.ConnectionType.b2g &&
					dataAllk.Selection.beamType ==  SelectionParams.BeamType.channel )))
				{
					RobotApplication app = ThisExtension.Robot.RobotApplication as RobotApplication;

					m_ControlProfile.SetSecondProfile(dataAllk.Girder, (ThisExtension as REX.Common.Robot.Tools.RassExtensionInterface).GetMainProfile(), app, ThisExtension.Units);
					
					m_ControlProfile.Enabled = true;
				}
				else
				{
					// In every other case the profile control can be edited only when the data
					// does not come from the structure.
					m_ControlProfile.Enabled = !dataAllk.Global.isFromStructure;
				}
			}		
			
			// These five calls mirror the reads in SetData, so a value shown here is written back
			// unchanged unless the user edits it.
			dfm.SetDataBase(cutDownEdit, iData.cutDown);
			dfm.SetDataBase(cutUoEdit, iData.cutUp);
			dfm.SetDataBase(cutLenEdit, iData.cutLength);
			dfm.SetDataBase(dsEdit, iData.dist);
			dfm.SetDataBase(levelEdit, iData.level);


			// The cuts group shows for a channel beam, or for code CM66 or EURO whatever the beam
			// type.
			cutsBeamGroupBox.Visible = dataAllk.Selection.beamType == SelectionParams.BeamType.channel ||
									   dataAllk.Global.code == JointCodeNumber.CM66 ||
									   dataAllk.Global.code == JointCodeNumber.EURO;
			// The level label, index label and edit box show only for a b2g connection.
			lbLevelLabel.Visible = dataAllk.Global.connectionType == GlobalParams.ConnectionType.b2g;
			rbIndexLabel.Visible = dataAllk.Global.connectionType == GlobalParams.ConnectionType.b2g;
			levelEdit.Visible = dataAllk.Global.connectionType == GlobalParams.ConnectionType.b2g;
		}
        /// <summary>
        /// Reads data from the dialog (step2)
        /// </summary>
		public void SetData()
		{
			if (REXInterfaceType.Extension != ThisExtension.ThisApplication.Context2.Product.Type)
			{
			    m_ControlProfile.SetData();
			}
				
			iData.cutDown = dfm.GetDataBase(cutDownEdit);
			iData.cutUp = dfm.GetDataBase(cutUoEdit);
			iData.cutLength = dfm.GetDataBase(cutLenEdit);
			iData.dist = dfm.GetDataBase(dsEdit);
			iData.level = dfm.GetDataBase(levelEdit);
		}

		/// <summary>
		/// UsrCtrlBeam_VisibleChanged sets cutsBeamGroupBox.Enabled again by its own rules, so the
		/// value set here can be replaced when visibility changes.
		/// </summary>
		public void EnableControls(bool enable)
		{
			cutsBeamGroupBox.Enabled = enable;
			levelEdit.Enabled = enable;
			dsEdit.Enabled = enable;
			panel.Enabled = enable;
			rbIndexLabel.Enabled = enable;
			rbLabel.Enabled = enable;
			lbLevelLabel.Enabled = enable;
			lbLabel.Enabled = enable;
		}

		/// <summary>
		/// Only the upper cut is read again here; the lower cut keeps its last stored value.
		/// Example: h = 300, cutUp = 20, cutDown = 30 gives a stiffener width of 300 - 20 - 30 =
		/// 250.
		/// </summary>
		private void cutUoEdit_Leave(object sender, EventArgs e)
		{
			iData.cutUp = dfm.GetDataBase(cutUoEdit);

			if (RightColumn)
				dataAllk.StiffRight.width.val = dataAllk.BeamRight.Dimens.h - iData.cutUp - iData.cutDown;
			else
				dataAllk.StiffLeft.width.val = dataAllk.BeamLeft.Dimens.h - iData.cutUp - iData.cutDown;

			(ThisExtension as REX.Common.Robot.Tools.RassExtensionInterface).SetE1();
		}

		/// <summary>
		/// Mirrors cutUoEdit_Leave: the lower cut is read again and the stored upper cut is used in
		/// the same subtraction.
		/// </summary>
		private void cutDownEdit_Leave(object sender, EventArgs e)
		{
			iData.cutDown = dfm.GetDataBase(cutDownEdit);

			if (RightColumn)
				dataAllk.StiffRight.width.val = dataAllk.BeamRight.Dimens.h - iData.cutUp - iData.cutDown;
			else
				dataAllk.StiffLeft.width.val = dataAllk.BeamLeft.Dimens.h - iData.cutUp - iData.cutDown;

			(ThisExtension as REX.Common.Robot.Tools.RassExtensionInterface).SetE1();
		}

		private void UsrCtrlBeam_VisibleChanged(object sender, EventArgs e)
		{
			// Does nothing until Initialize has supplied the shared data.
			if (dataAllk != null)
			{
				// With stiffeners selected, the cuts are enabled unless this side's stiffener is
				// long; without them, they are enabled only when a plate or an angle is selected.
				bool stifLong = RightColumn ? (dataAllk.Selection.stiffRight == SelectionParams.StiffType.long_s)
										  : (dataAllk.Selection.stiffLeft == SelectionParams.StiffType.long_s);

				cutsBeamGroupBox.Enabled = dataAllk.Selection.stiff ? !stifLong :
										   dataAllk.Selection.plate || dataAllk.Selection.angle;
				
				// When the group is enabled the three cut boxes get DISABLE_FORM; when it is
				// disabled they get READ_ONLY.
				EOnDisable on = cutsBeamGroupBox.Enabled ? EOnDisable.DISABLE_FORM : EOnDisable.READ_ONLY;

				cutLenEdit.OnDisableAction = on;
				cutUoEdit.OnDisableAction = on;
				cutDownEdit.OnDisableAction = on;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Applies the settings shared by all five edit boxes; resources are applied under the
		/// given key before Name is set to that same key.
		/// </summary>
		private void SetupEditBox(ComponentResourceManager resources, REXEditBox editBox, string name)
		{
			editBox.BackColor = SystemColors.Window;
			editBox.ColorBackgroundDisabled = Color.LightGray;
			editBox.Complex = false;
			editBox.ComplexSpaceSeparator = false;
			editBox.ComplexUnitOnEnd = false;
			editBox.CorrectValue = "";
			editBox.DataType = EControlType.Unit;
			editBox.Epsilon = 0;
			editBox.InvalidCharacters = "";
			resources.ApplyResources(editBox, name);
			editBox.MaxTokens = 0;
			editBox.MinTokens = 0;
			editBox.Name = name;
			editBox.OnDisableAction = EOnDisable.DISABLE_FORM;
			editBox.OriginalTextOnEnter = true;
			editBox.RangeMax = 0;
			editBox.RangeMin = 0;
			editBox.RememberCorrect = true;
			editBox.RoundingFractional = EFractialRound.None;
			editBox.RoundingIncrement = 1e-08;
			editBox.Separator = ".";
		}

		private void SetupIndexLabel(ComponentResourceManager resources, REXIndexLabel label, string name)
		{
			label.IndexCoeff = 0.9;
			label.LeftAlign = false;
			resources.ApplyResources(label, name);
			label.Name = name;
		}

		/// <summary>
		/// Builds the child controls and wires the two cut Leave handlers and the VisibleChanged
		/// handler; the edit-box resource keys, such as "h2bEdittBox" for cutDownEdit, differ from
		/// the field names.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlBeam));
			cutsBeamGroupBox = new GroupBox();
			cutLowLabel = new Label();
			cutUpLabel = new Label();
			lengthLabel = new Label();
			lbIndexLabel = new REXIndexLabel();
			h2bIndexLabel = new REXIndexLabel();
			h1bIndexLabel = new REXIndexLabel();
			cutDownEdit = new REXEditBox();
			cutUoEdit = new REXEditBox();
			cutLenEdit = new REXEditBox();
			dsEdit = new REXEditBox();
			levelEdit = new REXEditBox();
			lbLabel = new Label();
			lbLevelLabel = new Label();
			rbIndexLabel = new REXIndexLabel();
			rbLabel = new REXIndexLabel();
			panel = new Panel();
			cutsBeamGroupBox.SuspendLayout();
			SuspendLayout();

			cutsBeamGroupBox.Controls.Add(cutLowLabel);
			cutsBeamGroupBox.Controls.Add(cutUpLabel);
			cutsBeamGroupBox.Controls.Add(lengthLabel);
			cutsBeamGroupBox.Controls.Add(lbIndexLabel);
			cutsBeamGroupBox.Controls.Add(h2bIndexLabel);
			cutsBeamGroupBox.Controls.Add(h1bIndexLabel);
			cutsBeamGroupBox.Controls.Add(cutDownEdit);
			cutsBeamGroupBox.Controls.Add(cutUoEdit);
			cutsBeamGroupBox.Controls.Add(cutLenEdit);
			resources.ApplyResources(cutsBeamGroupBox, "CutsBeamGroupBox");
			cutsBeamGroupBox.Name = "CutsBeamGroupBox";
			cutsBeamGroupBox.TabStop = false;

			resources.ApplyResources(cutLowLabel, "CutLowLabel");
			cutLowLabel.Name = "CutLowLabel";

			resources.ApplyResources(cutUpLabel, "CutUpLabel");
			cutUpLabel.Name = "CutUpLabel";

			resources.ApplyResources(lengthLabel, "Lengthlabel");
			lengthLabel.Name = "Lengthlabel";

			SetupIndexLabel(resources, lbIndexLabel, "lbIndexLabel");
			SetupIndexLabel(resources, h2bIndexLabel, "h2bIndexLabel");
			SetupIndexLabel(resources, h1bIndexLabel, "h1bIndexLabel");

			SetupEditBox(resources, cutDownEdit, "h2bEdittBox");
			cutDownEdit.Leave += new EventHandler(cutDownEdit_Leave);

			SetupEditBox(resources, cutUoEdit, "h1bEdittBox");
			cutUoEdit.Leave += new EventHandler(cutUoEdit_Leave);

			SetupEditBox(resources, cutLenEdit, "lbEdittBox");
			SetupEditBox(resources, dsEdit, "sbEdittBox");
			SetupEditBox(resources, levelEdit, "rbEdittBox");

			resources.ApplyResources(lbLabel, "SpaceLabel");
			lbLabel.Name = "SpaceLabel";

			resources.ApplyResources(lbLevelLabel, "LevelLabel");
			lbLevelLabel.Name = "LevelLabel";

			SetupIndexLabel(resources, rbIndexLabel, "rbIndexLabel");
			SetupIndexLabel(resources, rbLabel, "sbIndexLabel");

			resources.ApplyResources(panel, "panel");
			panel.Name = "panel";

			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(panel);
			Controls.Add(rbIndexLabel);
			Controls.Add(rbLabel);
			Controls.Add(lbLevelLabel);
			Controls.Add(lbLabel);
			Controls.Add(levelEdit);
			Controls.Add(dsEdit);
			Controls.Add(cutsBeamGroupBox);
			Name = "UsrCtrlBeam";
			VisibleChanged += new EventHandler(UsrCtrlBeam_VisibleChanged);
			cutsBeamGroupBox.ResumeLayout(false);
			cutsBeamGroupBox.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
