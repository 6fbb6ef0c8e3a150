/*
 * Hosts a steel beam-to-column connection dialog inside the REX extension framework. It builds the
 * tabbed page controls, keeps them in step with one shared Data object and, when the product is
 * GT1, loads the joint from Robot and saves it back through a BeamColumnJointExtension.
 * OnCreateDialogs must build the page controls before OnCreateLayout registers them as layouts.
 * OnSetData, OnSetDialogs and the Command handler then move values between the pages, the data and
 * the joint. One flag stops left-side pages being redrawn during a bulk refresh, another makes
 * Refresh commands be ignored while saving, and symmetrical joints get their right-side data
 * mirrored onto the left.
 */
using REX.Common;
using Autodesk.REX.Common;
using RobotOM;
using REX.Common.Robot.Tools;
using REX.Common.Robot.Layout;
using REX.DSteelConnBeamData;
using REX.DSteelConnB2C.Resources.Dialogs;
using REX.DSteelConnComponents;
using SteelJoints;

namespace App.Extensions
{
	
	/// <summary>
	/// The REX host constructs this object and drives it through the On* overrides, Command and
	/// Event. Every page control is given this instance and the same Data object, so an edit made
	/// on one page is stored in m_data and seen by all the other pages without any copying between
	/// them.
	/// </summary>
	internal sealed class SteelConnectionExtension: REXExtension, RassExtensionInterface
	{
		/// <summary>
		/// Selection page, exposed both as this public field and through GetSelectElementControl.
		/// It is assigned only in OnCreateDialogs, so OnCreateLayout, OnSetData, UpdateDialogs and
		/// the RASS:UpdateJointsNoName command rely on OnCreateDialogs having run first. Before
		/// that, any of them would throw a NullReferenceException on this field.
		/// </summary>
		public REX.DSteelConnB2C.Resources.Dialogs.UsrCtrlSelectElement SelectElementControl;
		private Data m_data;
		/// <summary>
		/// Results store created in the constructor. GetResultsStore and the GetResults override
		/// both return this object, typed for internal callers and for the REX host respectively.
		/// </summary>
		private SteelConnectionResults m_results;
		/// <summary>
		/// Main form, created lazily by GetForm. UpdateFormTitle and UpdateFormLocation write its
		/// Text and Location directly, so they assume GetForm has already been called.
		/// </summary>
		private MainForm m_dialog;
		/// <summary>
		/// Main control, created lazily by GetMainControl, which GetControl also calls.
		/// OnCreateDialogs and the RASS:Refresh command call SetImageList on this field directly,
		/// so it must exist before either of them runs.
		/// </summary>
		private MainControl m_mainControl;
		/// <summary>
		/// Link to the Robot joint. It is assigned only in OnCreate, and only when the product type
		/// is GT1; otherwise it stays null. OnRun tests it for null before saving. GetConnection,
		/// the angle and seat getters, UpdateDialogs and several commands call through it directly,
		/// so they rely on it having been set.
		/// </summary>
		private BeamColumnJointExtension m_design;
		/// <summary>
		/// Profiles page. OnCreateDialogs builds it before the plate and angle pages, because those
		/// pages take its LeftSectionButton and RightSectionButton through SetProperties. Building
		/// it later would dereference a null field.
		/// </summary>
		private REX.DSteelConnComponents.UsrCtrlProfiles m_ctrlProfiles;
		/// <summary>
		/// This field and the following UsrCtrlAngles fields each hold one page of the same class.
		/// The DialogType given at construction selects what the page holds. Code that addresses
		/// one side casts leftControl, rightControl or mainControl to the concrete page type, and
		/// such a cast throws InvalidCastException if the runtime type differs.
		/// </summary>
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlAngles;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlBrackets;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlPlates;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlSeats;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlWelds;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlWeldsSB;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlAngleBolts;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlPlateBolts;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlBracketBolts;
		private REX.DSteelConnComponents.UsrCtrlAngles m_ctrlSeatBolts;
		
		private bool m_blockDialogUpdate;
		
		/// <summary>
		/// True only while OnRun saves the joint to Robot. The Command handler ignores RASS:Refresh
		/// while this flag is set, so a refresh that arrives during the save does not reload the
		/// connection or redraw the pages partway through.
		/// </summary>
		private bool isCopying;
		
		
		/// <summary>
		/// Creates the shared Data and results objects, each given this extension. The page
		/// controls are created later in OnCreateDialogs and m_design later in OnCreate, so after
		/// construction only m_data, m_results and isCopying are ready.
		/// </summary>
		public SteelConnectionExtension(REXApplication App): base(App)
		{
			m_data = new Data(this);
			m_results = new SteelConnectionResults(this);
			
			isCopying = false;
		}
		
		/// <summary>
		/// Returns m_design as it stands, which is null unless OnCreate ran for GT1.
		/// GetMainProfile, GetJointInfo and the angle and seat getters call through the result
		/// directly.
		/// </summary>
		public BeamColumnJointExtension GetConnection()
		{
			return this.m_design;
		}
		
		public REX.DSteelConnB2C.Resources.Dialogs.UsrCtrlSelectElement GetSelectElementControl()
		{
			return this.SelectElementControl;
		}
		
		/// <summary>
		/// Resets the e1 edge distance on the left and right plate-bolt pages, on all three
		/// angle-bolt pages, and on the upper and lower groups of the left and right seat-bolt and
		/// bracket-bolt pages. The main seat-bolt page is the exception: both of its groups get
		/// SetDist_e2 instead. The main plate-bolt and bracket-bolt pages are not called. Each cast
		/// assumes the page type created for that DialogType.
		/// </summary>
		public void SetE1()
		{
			((UsrCtrlBolts)this.m_ctrlPlateBolts.leftControl).SetDist_e1();
			((UsrCtrlBolts)this.m_ctrlPlateBolts.rightControl).SetDist_e1();
			
			((UsrCtrlBolts)this.m_ctrlAngleBolts.leftControl).SetDist_e1();
			((UsrCtrlBolts)this.m_ctrlAngleBolts.rightControl).SetDist_e1();
			((UsrCtrlBolts)this.m_ctrlAngleBolts.mainControl).SetDist_e1();
			
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.leftControl).UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.leftControl).UsrCtrlBoltsDownSeatBracket.SetDist_e1();
			
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.rightControl).UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.rightControl).UsrCtrlBoltsDownSeatBracket.SetDist_e1();
			
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.mainControl).UsrCtrlBoltsUpSeatBracket.SetDist_e2();
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.mainControl).UsrCtrlBoltsDownSeatBracket.SetDist_e2();
			
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlBracketBolts.leftControl).UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlBracketBolts.leftControl).UsrCtrlBoltsDownSeatBracket.SetDist_e1();
			
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlBracketBolts.rightControl).UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			((UsrCtrlBoltsSeatsBrackets)this.m_ctrlBracketBolts.rightControl).UsrCtrlBoltsDownSeatBracket.SetDist_e1();
			
		}
		
		/// <summary>
		/// Turns the right and main angle-bolt grids into a single column when vertical is true, or
		/// a single row when it is false. The count is moved across, so a one-line grid keeps its
		/// bolts: cols 3 and rows 1 becomes rows 3 and cols 1. A grid with several rows and several
		/// columns keeps only the moved count: rows 2 and cols 3 become rows 3 and cols 1, so six
		/// bolts become three. The left grid is not changed.
		/// </summary>
		public void SwitchRowsWithColumns(bool vertical)
		{
			if (vertical == true)
			{
				this.GetBeamData().AngleBoltsRight.rows = this.GetBeamData().AngleBoltsRight.cols;
				// The order of these two steps matters: rows has to read cols before cols is
				// overwritten with 1; otherwise both counts would end up as 1.
				this.GetBeamData().AngleBoltsRight.cols = 1;
				
				this.GetBeamData().AngleBoltsMain.rows = this.GetBeamData().AngleBoltsMain.cols;
				this.GetBeamData().AngleBoltsMain.cols = 1;
				
				this.GetBeamData().Global.boltsType = Data.GlobalParams.BoltsType.vertical;
			}
			
			if (vertical == false)
			{
				// Reverse direction: cols takes the old rows before rows is reset to 1, so rows 4
				// and cols 1 becomes cols 4 and rows 1.
				this.GetBeamData().AngleBoltsRight.cols = this.GetBeamData().AngleBoltsRight.rows;
				this.GetBeamData().AngleBoltsRight.rows = 1;
				
				this.GetBeamData().AngleBoltsMain.cols = this.GetBeamData().AngleBoltsMain.rows;
				this.GetBeamData().AngleBoltsMain.rows = 1;
				
				this.GetBeamData().Global.boltsType = Data.GlobalParams.BoltsType.horizontal;
			}
			
			// Redraws the angle-bolt pages from the changed counts; without this call the pages
			// would keep showing the old rows and columns.
			this.m_ctrlAngleBolts.SetDialog();
		}
		
		public void SetVisibleLayouts()
		{
			// Remembers the page shown before any visibility changes, so it can be reselected at
			// the end if it is still visible.
			REXLayoutItem layoutItemC = Layout.Current;
			string strDescription = "";
			
			// The selection page is always visible. The component pages below follow their
			// Selection flags, so a component that has not been chosen has no visible page.
			Layout.GetItem(Data.LNames.selection.ToString()).Visible = true;
			
			Layout.GetItem(Data.LNames.angles.ToString()).Visible = this.GetBeamData().Selection.angle;
			Layout.GetItem(Data.LNames.plate.ToString()).Visible = this.GetBeamData().Selection.plate;
			Layout.GetItem(Data.LNames.seats.ToString()).Visible = this.GetBeamData().Selection.seat;
			Layout.GetItem(Data.LNames.brackets.ToString()).Visible = this.GetBeamData().Selection.stiff;
			
			// The welds page is shown when the angle control reports a visible weld page on the
			// left or the right side, or whenever a plate is selected.
			bool bWelds = this.m_ctrlAngles.IsPageVisible(Data.DialogType.weld, Data.Side.left) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.weld, Data.Side.right);
			bool bWeldsPlate = this.GetBeamData().Selection.plate;
			Layout.GetItem(Data.LNames.welds.ToString()).Visible = bWelds || bWeldsPlate;
			
			// Description precedence: the text is empty when neither an angle nor a plate is
			// selected, and it is the angle text for angles alone. When a plate is selected the
			// plate text is used, because the plate test comes second and overwrites the angle
			// text.
			if (this.GetBeamData().Selection.angle)
				strDescription = REX.DSteelConnB2C.Resources.Strings.Texts.AngleWeldsDescription();
			
			if (this.GetBeamData().Selection.plate)
				strDescription = REX.DSteelConnB2C.Resources.Strings.Texts.PlateWeldsDescription();
			
			Layout.GetItem(Data.LNames.welds.ToString()).Description = strDescription;
			
			// The angle-bolt page is shown if the angle control reports an angle-bolt page on the
			// left, main or right side. Its description is reset to the angle-bolt title on every
			// call.
			bool bAngleBolts = this.m_ctrlAngles.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.left) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.main) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.right);
			Layout.GetItem(Data.LNames.angle_bolts.ToString()).Visible = bAngleBolts;
			Layout.GetItem(Data.LNames.angle_bolts.ToString()).Description = REX.DSteelConnB2C.Resources.Strings.Texts.AngleBoltsTitle();
			
			// Plate-bolt visibility depends on the left and right sides only. Bracket-bolt
			// visibility follows the stiff selection flag directly rather than a page query.
			Layout.GetItem(Data.LNames.plate_bolts.ToString()).Visible = this.m_ctrlAngles.IsPageVisible(Data.DialogType.plate_bolts, Data.Side.left) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.plate_bolts, Data.Side.right);
			Layout.GetItem(Data.LNames.bracket_bolts.ToString()).Visible = this.GetBeamData().Selection.stiff;
			
			Layout.GetItem(Data.LNames.seat_bolts.ToString()).Visible = this.m_ctrlSeats.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.left) || this.m_ctrlSeats.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.main) || this.m_ctrlSeats.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.right);
			
			// The seat and bracket weld page is shown when any of the queried weld pages is
			// visible or when stiff is selected, so selecting brackets is enough on its own to
			// show it.
			Layout.GetItem(Data.LNames.sb_welds.ToString()).Visible = this.m_ctrlSeats.IsPageVisible(Data.DialogType.sb_weld, Data.Side.left) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.sb_weld, Data.Side.main) || this.m_ctrlAngles.IsPageVisible(Data.DialogType.sb_weld, Data.Side.right) || this.GetBeamData().Selection.stiff;
			
			// strDescription is not cleared before these tests. With neither stiff nor seat
			// selected, the sb_welds page gets whatever text the welds page was given above. With
			// both selected, the seat text wins because its test runs last.
			if (this.GetBeamData().Selection.stiff)
				strDescription = REX.DSteelConnB2C.Resources.Strings.Texts.BracketWeldsDescription();
			
			if (this.GetBeamData().Selection.seat)
				strDescription = REX.DSteelConnB2C.Resources.Strings.Texts.SeatWeldsDescription();
			
			Layout.GetItem(Data.LNames.sb_welds.ToString()).Description = strDescription;
			
			// The earlier page stays selected if it exists and is still visible. If there was
			// none, or it has just been hidden, the always-visible selection page is shown
			// instead, so the dialog does not stay on a hidden layout.
			if (layoutItemC != null && Layout.GetItem(layoutItemC.Name).Visible)
				Layout.SelectLayout(layoutItemC.Name);
			else
				Layout.SelectLayout(Data.LNames.selection.ToString());
			
			// Applies the visibility, description and selection changes made above to the
			// displayed layout list.
			Layout.Update();
		}
		
		/// <summary>
		/// Mirrors every right-side component onto the left when the stored Selection.symmetrical
		/// flag is true. It then enables or disables the left pages for angles, brackets, seats,
		/// welds, seat and bracket welds, angle bolts and plate bolts from the symmetrical
		/// argument; these pages are disabled when the argument is true. The copy tests the data
		/// flag and not the argument, so passing a different value only changes which pages can be
		/// edited.
		/// </summary>
		public void CopyRightToLeft(bool symmetrical)
		{
			// copying only for symmetrical joints
			if (this.GetBeamData().Selection.symmetrical == true)
			{
				// the left beam section is read from the right profile definition
				if (this.ThisApplication.Context2.Product.Type != REXInterfaceType.STEEL)
				{
					// Only in GT1, the left beam section is read from Robot for the joint node
					// using the right beam profile and written into BeamLeft by ref. The left beam
					// therefore takes the right beam's section before the profile page copies
					// across. For STEEL and every other product this read is skipped.
					if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
					{
						RobotApplication robotApp = Robot.RobotApplication as RobotApplication;
						REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(this.m_design.GetConnectionInfo().Node,
						                                                         this.m_design.GetBeamRightProfile(),
						                                                         ref this.GetBeamData().BeamLeft,
						                                                         robotApp,
						                                                         Units,
						                                                         this.m_design.GetConnectionInfo().DefType);
					}
				}
				
				// Profiles and plates are copied through their page controls. The other components
				// are copied at data level with Copy, each left object taking the values of its
				// right counterpart: angles, brackets, angle bolts, seat and bracket welds, upper
				// and lower seat bolts, seats, welds, and upper and lower bracket bolts.
				this.m_ctrlProfiles.CopyRightToLeft();
				
				this.m_ctrlPlates.CopyRightToLeft();
				
				this.GetBeamData().AngleLeft.Copy(this.GetBeamData().AngleRight);
				this.GetBeamData().BracketLeft.Copy(this.GetBeamData().BracketRight);
				
				this.GetBeamData().AngleBoltsLeft.Copy(this.GetBeamData().AngleBoltsRight);
				
				this.GetBeamData().SBWeldsLeft.Copy(this.GetBeamData().SBWeldsRight);
				this.GetBeamData().SeatBoltsLowerLeft.Copy(this.GetBeamData().SeatBoltsLowerRight);
				
				this.GetBeamData().SeatBoltsUpperLeft.Copy(this.GetBeamData().SeatBoltsUpperRight);
				this.GetBeamData().SeatLeft.Copy(this.GetBeamData().SeatRight);
				this.GetBeamData().WeldsLeft.Copy(this.GetBeamData().WeldsRight);
				this.GetBeamData().BracketBoltsLowerLeft.Copy(this.GetBeamData().BracketBoltsLowerRight);
				
				this.GetBeamData().BracketBoltsUpperLeft.Copy(this.GetBeamData().BracketBoltsUpperRight);
				
				// The left pages are redrawn from the copied data only when UpdateDialogs is not
				// running. While it runs, the flag is set and the redraw comes from UpdateDialogs'
				// own SetDialog calls on the whole controls.
				if (!this.m_blockDialogUpdate)
				{
					((UsrCtrlAngle)this.m_ctrlAngles.leftControl).SetDialog(this.GetJointInfo(), this.GetLeftAngle());
					((UsrCtrlBrackets)this.m_ctrlBrackets.leftControl).SetDialog();
					((UsrCtrlSeats)this.m_ctrlSeats.leftControl).SetDialog();
					((UsrCtrlWelds)this.m_ctrlWelds.leftControl).SetDialog();
					((UsrCtrlSeatsBracketsWelds)this.m_ctrlWeldsSB.leftControl).SetDialog();
					((UsrCtrlBolts)this.m_ctrlAngleBolts.leftControl).SetDialog();
					((UsrCtrlBolts)this.m_ctrlPlateBolts.leftControl).SetDialog();
					((UsrCtrlBoltsSeatsBrackets)this.m_ctrlSeatBolts.leftControl).SetDialog();
					((UsrCtrlBoltsSeatsBrackets)this.m_ctrlBracketBolts.leftControl).SetDialog();
				}
			}
			
			((UsrCtrlAngle)this.m_ctrlAngles.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlBrackets)this.m_ctrlBrackets.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlSeats)this.m_ctrlSeats.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlWelds)this.m_ctrlWelds.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlSeatsBracketsWelds)this.m_ctrlWeldsSB.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlBolts)this.m_ctrlAngleBolts.leftControl).EnableControls(symmetrical != true);
			((UsrCtrlBolts)this.m_ctrlPlateBolts.leftControl).EnableControls(symmetrical != true);
		}
		
		/// <summary>
		/// Column profile of the current connection, read through m_design.
		/// </summary>
		public RJointProfile GetMainProfile()
		{
			return this.GetConnection().GetColumnProfile();
		}
		
		public RJointProfile GetLeftAngle()
		{
			return (RJointProfile)((RJointAngle)((RJointBeamAngle)((RJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).AngleLeft).Element).Profile;
		}
		
		/// <summary>
		/// Same chain as GetLeftAngle, but through AngleRight.
		/// </summary>
		public RJointProfile GetRightAngle()
		{
			return (RJointProfile)((RJointAngle)((RJointBeamAngle)((RJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).AngleRight).Element).Profile;
		}
		
		public RJointConnectionInfo GetJointInfo()
		{
			return this.GetConnection().GetConnectionInfo();
		}
		
		/// <summary>
		/// Returns the left upper seat profile. It takes the L-seat object when SeatLeft.seatType
		/// is seatL and the T-seat object for any other seat type. The next three getters follow
		/// the same pattern for the left lower, right upper and right lower seats. The right-side
		/// getters test SeatRight.seatType, so the two sides can use different seat types.
		/// </summary>
		public RJointProfile GetLUSeat()
		{
			if (this.GetBeamData().SeatLeft.seatType == Data.SeatsParams.SeatType.seatL)
				return ((IRJointBeamSeatL)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).LSeatLeftUp).Profile;
			else
				return ((IRJointBeamSeatT)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).TSeatLeftUp).Profile;
		}
		
		public RJointProfile GetLLSeat()
		{
			if (this.GetBeamData().SeatLeft.seatType == Data.SeatsParams.SeatType.seatL)
				return ((IRJointBeamSeatL)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).LSeatLeftDown).Profile;
			else
				return ((IRJointBeamSeatT)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).TSeatLeftDown).Profile;
		}
		
		public RJointProfile GetRUSeat()
		{
			if (this.GetBeamData().SeatRight.seatType == Data.SeatsParams.SeatType.seatL)
				return ((IRJointBeamSeatL)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).LSeatRightUp).Profile;
			else
				return ((IRJointBeamSeatT)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).TSeatRightUp).Profile;
		}
		
		public RJointProfile GetRLSeat()
		{
			if (this.GetBeamData().SeatRight.seatType == Data.SeatsParams.SeatType.seatL)
				return ((IRJointBeamSeatL)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).LSeatRightDown).Profile;
			else
				return ((IRJointBeamSeatT)((IRJointBeamColumn)this.GetConnection().GetBeamColumnJoint()).TSeatRightDown).Profile;
		}
		
		/// <summary>
		/// In GT1 the connection object is created and filled from Robot after the base creation
		/// has run. In any other product m_design is not created.
		/// </summary>
		public override void OnCreate()
		{
			base.OnCreate();
			
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
			{
				this.m_design = new BeamColumnJointExtension(this);
				this.m_design.InitializeFromRobot();
			}
		}
		
		// Default Layout of dialog
		public override void OnCreateLayout()
		{
			// Runs after OnCreateDialogs has created all twelve page controls. Each page lays
			// itself out and is then hidden before it is registered as a layout below.
			base.OnCreateLayout();
			this.SelectElementControl.SetLayout();
			this.m_ctrlProfiles.SetLayout();
			this.m_ctrlAngles.SetLayout();
			this.m_ctrlBrackets.SetLayout();
			this.m_ctrlPlates.SetLayout();
			this.m_ctrlWelds.SetLayout();
			this.m_ctrlWeldsSB.SetLayout();
			this.m_ctrlSeats.SetLayout();
			this.m_ctrlPlateBolts.SetLayout();
			this.m_ctrlAngleBolts.SetLayout();
			this.m_ctrlBracketBolts.SetLayout();
			this.m_ctrlSeatBolts.SetLayout();
			this.SelectElementControl.Visible = false;
			this.m_ctrlProfiles.Visible = false;
			this.m_ctrlAngles.Visible = false;
			this.m_ctrlPlates.Visible = false;
			this.m_ctrlWelds.Visible = false;
			this.m_ctrlWeldsSB.Visible = false;
			this.m_ctrlSeats.Visible = false;
			this.m_ctrlAngleBolts.Visible = false;
			this.m_ctrlPlateBolts.Visible = false;
			this.m_ctrlBrackets.Visible = false;
			this.m_ctrlBracketBolts.Visible = false;
			this.m_ctrlSeatBolts.Visible = false;
			// The print separator and the print menu item are hidden by their command names.
			UI.HideCommand("ToolStripSeparatorBPrint");
			UI.HideCommand("ToolStripMenuItemPrint");
			
			// The options value is assigned first and the lowest bit is then added with OR. The
			// order of these two steps matters: swapping them would lose that bit.
			Layout.ConstOptions = 14336L;
			Layout.ConstOptions |= 1L;
			
			// Twelve layouts are registered, one per page, each with a trailing argument running
			// from 0 to 11. Each layout is keyed by its Data.LNames name, so SetVisibleLayouts and
			// SelectLayout can find it with GetItem. The welds and sb_welds layouts share the
			// welds title.
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.selection.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.SelectionTitle(), 2L, SelectElementControl, null, 0));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.profiles.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.ProfilesTitle(), 2L, m_ctrlProfiles, null, 1));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.angles.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.AnglesTitle(), 2L, m_ctrlAngles, null, 2));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.plate.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.PlateTitle(), 2L, m_ctrlPlates, null, 3));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.brackets.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.BracketsTitle(), 2L, m_ctrlBrackets, null, 4));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.welds.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.WeldsTitle(), 2L, m_ctrlWelds, null, 5));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.sb_welds.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.WeldsTitle(), 2L, m_ctrlWeldsSB, null, 6));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.seats.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.SeatsTitle(), 2L, m_ctrlSeats, null, 7));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.plate_bolts.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.PlateBoltsTitle(), 2L, m_ctrlPlateBolts, null, 8));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.angle_bolts.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.AngleBoltsTitle(), 2L, m_ctrlAngleBolts, null, 9));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.bracket_bolts.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.BracketBoltsTitle(), 2L, m_ctrlBracketBolts, null, 10));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.seat_bolts.ToString(), "", REX.DSteelConnB2C.Resources.Strings.Texts.SeatBoltsTitle(), 2L, m_ctrlSeatBolts, null, 11));
			
			// Visibility is computed only after every layout exists, because SetVisibleLayouts
			// looks each layout up by name.
			this.UpdateLayoutsForCode();
			this.SetVisibleLayouts();
		}
		
		// Set dialog data
		public override void OnSetDialogs()
		{
			// Redraws all pages from the current connection, then shows the selection page. In GT1
			// the form is also moved to its Robot dialog location.
			base.OnSetDialogs();
			this.UpdateDialogs();
			Layout.SelectLayout(Data.LNames.selection.ToString());
			
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
				this.UpdateFormLocation();
		}
		
		// Set dialog data
		public override void OnSetData()
		{
			// Each page stores its values through SetData. In GT1, m_design.RefreshData runs only
			// after all pages have stored their values.
			base.OnSetData();
			this.SelectElementControl.SetData();
			this.m_ctrlProfiles.SetData();
			this.m_ctrlAngles.SetData();
			this.m_ctrlPlates.SetData();
			this.m_ctrlBrackets.SetData();
			this.m_ctrlWelds.SetData();
			this.m_ctrlWeldsSB.SetData();
			this.m_ctrlSeats.SetData();
			this.m_ctrlPlateBolts.SetData();
			this.m_ctrlAngleBolts.SetData();
			this.m_ctrlBracketBolts.SetData();
			this.m_ctrlSeatBolts.SetData();
			
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
			{
				this.UpdateBuildingDesignSettings();
				this.m_design.RefreshData();
			}
		}
		
		// Can we run the REX Extension (Called before OnCreateLayout()).
		public override bool OnCanRun()
		{
			return RunQuestion(REX.DSteelConnB2C.Resources.Strings.Texts.RunQuestionCaption(), REX.DSteelConnB2C.Resources.Strings.Texts.RunQuestionText());
		}
		
		// Run calculations etc. here.
		public override void OnRun()
		{
			// In GT1 the joint is saved to Robot with isCopying raised, so RASS:Refresh commands
			// that arrive during the save are ignored; the flag is lowered afterwards. The
			// right-to-left copy then runs with the stored symmetrical flag, for every product.
			base.OnRun();
			
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
				if (this.m_design != null)
				{
					this.isCopying = true;
					this.m_design.SaveToRobot();
					this.isCopying = false;
				}
			
			this.CopyRightToLeft(this.GetBeamData().Selection.symmetrical);
		}
		
		// After calculations you can show a extension results (if can run was true and run fuction execute successfully).
		public override void OnShowResults()
		{
			base.OnShowResults();
		}
		
		public override bool OnCanClose(REXCanCloseType type)
		{
			// OK and RUN close requests are always accepted; every other close type is decided by
			// the base class.
			if ((REXCanCloseType.OK == type) || (REXCanCloseType.RUN == type))
				return true;
			return base.OnCanClose(type);
		}
		
		public override void OnClose()
		{
			base.OnClose();
		}
		
		// Actions if user change layout.
		public override void OnActivateLayout(REXLayoutItem item, bool activated)
		{
			base.OnActivateLayout(item, activated);
		}
		
		// Actions afted error was selected.
		public override void OnErrorSelected(REXErrorsEventArgs args)
		{
			base.OnErrorSelected(args);
		}
		
		// Returns extensions descriptions.
		public override string OnGetText(string key)
		{
			// The module description and version info keys have their own texts. Any other key is
			// looked up in the string resources, where ResourceManager.GetString returns null for
			// a name it does not contain.
			if (key == "REX_ModuleDescription")
				return REX.DSteelConnB2C.Resources.Strings.Texts.ModuleDescription();
			
			if (key == "REX_VersionInfo")
				return REX.DSteelConnB2C.Resources.Strings.Texts.VersionInfo();
			
			return REX.DSteelConnB2C.Resources.Strings.Texts.ResourceManager.GetString(key);
		}
		
		// Create User Dialogs
		public override bool Create()
		{
			return base.Create();
		}
		
		// Setup user dialogs
		public override void Setup()
		{
			base.Setup();
		}
		
		// Handles user interface and program commands.
		public override object Command(ref REXCommand command)
		{
			// A UI command whose command object is the string UserInterface asks whether the
			// interface should be shown. The answer depends on the product type and the run
			// context.
			if (command.Command == REXCommandType.UI && command.CommandObject.GetType().Equals(typeof(string)) && (string)command.CommandObject == "UserInterface")
			{
				if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.STEEL)
				{
					// For STEEL the answer is true only when the run context is SOLRADEXCreate or
					// SOLRADEXModify; any other context, including an empty one, gives false.
					if (this.ExtensionContext.Control.RunContext == "SOLRADEXCreate" || this.ExtensionContext.Control.RunContext == "SOLRADEXModify")
					{
						return true;
					}
					else
					{
						return false;
					}
				}
				else if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
				{
					// For GT1 the answer is true only when the run context is empty.
					if (this.ExtensionContext.Control.RunContext == "")
					{
						return true;
					}
					else
					{
						return false;
					}
				}
				// Products other than STEEL and GT1 get null. In all three UI cases the method
				// returns here without reaching base.Command.
				return null;
			}
			else if (command.Command == REXCommandType.PROGRAM_COMMAND)
			{
				// Refresh command is issued after you change any dialog value.
				if (!this.isCopying && (string)command.CommandObject == "RASS:Refresh")
				{
					// Refresh reloads the connection first, then refreshes the image list,
					// recomputes page visibility, redraws every page and repositions the form. The
					// reload comes first because UpdateDialogs reads the connection's profiles
					// from m_design.
					this.m_design.LoadConnection();
					
					this.m_mainControl.SetImageList();
					
					this.SetVisibleLayouts();
					this.UpdateDialogs();
					this.UpdateFormLocation();
				}
				else if ((string)command.CommandObject == "RASS:UpdateParams") // Update of all parameters
				{
					// UpdateParams reloads the connection and redraws the pages, without changing
					// visibility, images or the form location.
					this.m_design.LoadConnection();
					this.UpdateDialogs();
				}
				else if ((string)command.CommandObject == "RASS:CodeChanged")
				{
					this.m_design.LoadConnection();
					
					// Only the listed codes are handled. For any other code number the command
					// returns false at once: LoadConnection has already run, but the pages, title
					// and layouts are not updated and base.Command is not called.
					switch(this.m_design.GetJointCodeNumber())
					{
						case Data.JointCodeNumber.PN03200:
						case Data.JointCodeNumber.EURO:
						case Data.JointCodeNumber.CM66:
						case Data.JointCodeNumber.EURO2004:
						case Data.JointCodeNumber.EURO2004_POL:
						case Data.JointCodeNumber.EURO2004_ESP:
						case Data.JointCodeNumber.EURO2004_FRA:
							break;
						
						default:
							return false;
					}
					
					// For a supported code the pages are redrawn first, then the code settings,
					// the form title with the new code name, the building design settings and the
					// layouts are updated.
					this.UpdateDialogs();
					this.UpdateCodeSettings();
					this.UpdateFormTitle();
					this.UpdateBuildingDesignSettings();
					this.UpdateLayoutsForCode();
				}
				else if ((string)command.CommandObject == "RASS:MaterialsChanged")
				{
					// A materials change only redraws the pages. BoltsChanged, on the next line,
					// is accepted and does nothing in this method.
					this.UpdateDialogs();
				}
				else if ((string)command.CommandObject == "RASS:BoltsChanged") {}
				else if ((string)command.CommandObject == "RASS:UnitsChanged")
				{
					// A units change goes through OnPreferencesChanged, so the base preference
					// handling is wrapped by the DFM before and after calls.
					this.OnPreferencesChanged();
				}
				else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
				{
					// Calls UpdateJointsNoName on the nested joint control of the selection page.
					this.SelectElementControl.m_UsrCtrlRobotJointNoName.UpdateJointsNoName();
				}
			}
			// Every program command, handled or not, and every command of another type also
			// reaches the base class. The only exceptions are the UI query and the
			// unsupported-code case, which return earlier.
			return base.Command(ref command);
		}
		
		// User events after user interface update.
		public override object Event(ref REXEvent evt)
		{
			return base.Event(ref evt);
		}
		
		public MainControl GetMainControl()
		{
			// Created on the first call and reused after that. ReferenceEquals compares with null
			// without going through any overloaded equality operator.
			if (object.ReferenceEquals(m_mainControl, null))
				m_mainControl = new MainControl(this);
			return m_mainControl;
		}
		
		public override REXExtensionForm GetForm()
		{
			// The form is created on the first call, and the same instance is returned on every
			// later call.
			if (object.ReferenceEquals(m_dialog, null))
				m_dialog = new MainForm(this);
			return m_dialog;
		}
		
		public override REXExtensionControl GetControl()
		{
			return this.GetMainControl();
		}
		
		public override void OnPreferencesChanged()
		{
			// The base preference handling runs between BeforeParamsChange and AfterParamsChange,
			// so every parameter change made by the base falls inside that pair.
			this.DFM.BeforeParamsChange();
			base.OnPreferencesChanged();
			this.DFM.AfterParamsChange();
		}
		
		public Data GetBeamData()
		{
			return this.m_data;
		}
		
		public SteelConnectionResults GetResultsStore()
		{
			return this.m_results;
		}
		
		public override REXResults GetResults()
		{
			return this.m_results;
		}
		
		public override REXData GetData()
		{
			return this.m_data;
		}
		
		public void ShowError(string message, REXErrorLevel level)
		{
			// Every message is added to the system error list under the MyError name. Only a STOP
			// level also shows a modal message box over the extension window, captioned with the
			// module description, and turns off the extension's errors dialog.
			this.System.SystemBase.Errors.AddError("MyError", message, null, level);
			if (level == REXErrorLevel.STOP)
			{
				global::System.Windows.Forms.MessageBox.Show(this.ThisApplication.GetExtension().GetWindowForParent(), message, REX.DSteelConnB2C.Resources.Strings.Texts.ModuleDescription(), global::System.Windows.Forms.MessageBoxButtons.OK);
				this.ExtensionContext.Control.ShowErrorsDialog = false;
			}
		}
		
		private void UpdateDialogs()
		{
			this.m_blockDialogUpdate = true;
			this.SelectElementControl.SetDialog();
			// The profiles page is the only page given data directly here: the connection info and
			// the column, right beam and left beam profiles, all read from m_design, which must
			// already exist.
			this.m_ctrlProfiles.SetDialog(this.GetConnection().GetConnectionInfo(),
			                         this.GetConnection().GetColumnProfile(),
			                         this.GetConnection().GetBeamRightProfile(),
			                         this.GetConnection().GetBeamLeftProfile());
			this.m_ctrlAngles.SetDialog();
			this.m_ctrlBrackets.SetDialog();
			this.m_ctrlPlates.SetDialog();
			
			this.m_ctrlSeats.SetDialog();
			this.m_ctrlWelds.SetDialog();
			this.m_ctrlWeldsSB.SetDialog();
			
			this.m_ctrlPlateBolts.SetDialog();
			this.m_ctrlAngleBolts.SetDialog();
			this.m_ctrlBracketBolts.SetDialog();
			this.m_ctrlSeatBolts.SetDialog();
			
			this.m_blockDialogUpdate = false;
			this.UpdateFormTitle();
		}
		
		private void UpdateCodeSettings()
		{
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
				switch(this.m_design.GetJointCodeNumber())
				{
					case Data.JointCodeNumber.PN03200:
						break;
					
					case Data.JointCodeNumber.EURO:
						break;
					
					case Data.JointCodeNumber.CM66:
						break;
					
					case Data.JointCodeNumber.EURO2004:
						break;
					
					case Data.JointCodeNumber.EURO2004_POL:
						break;
					
					case Data.JointCodeNumber.EURO2004_ESP:
						break;
					
					case Data.JointCodeNumber.EURO2004_FRA:
					
					default:
						break;
				}
		}
		
		private void UpdateLayoutsForCode()
		{
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
			{
				switch(this.m_design.GetJointCodeNumber())
				{
					case Data.JointCodeNumber.PN03200:
						break;
					
					case Data.JointCodeNumber.EURO:
						break;
					
					case Data.JointCodeNumber.CM66:
						break;
					
					case Data.JointCodeNumber.EURO2004:
						break;
					
					case Data.JointCodeNumber.EURO2004_POL:
						break;
					
					case Data.JointCodeNumber.EURO2004_ESP:
						break;
					
					case Data.JointCodeNumber.EURO2004_FRA:
					
					default:
						break;
				}
			}
		}
		
		// <summary>
		// SET NAME OF FORM DISPLAYED IN BUILDING DESIGN
		// </summary>
		private void UpdateFormTitle()
		{
			// GT1 only. The title is the I-beam or other-beam text, then a dash separator, then
			// the code name: title text T with code name C gives "T - C". m_dialog must already
			// exist.
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
			{
				if (this.m_data.Selection.beamType == Data.SelectionParams.BeamType.I)
				{
					this.m_dialog.Text = REX.DSteelConnB2C.Resources.Strings.Texts.IBeamFormTitle();
				}
				else
				{
					this.m_dialog.Text = REX.DSteelConnB2C.Resources.Strings.Texts.OtherBeamFormTitle();
				}
				
				this.m_dialog.Text += " - ";
				this.m_dialog.Text += this.m_design.GetCodeName();
			}
		}
		
		// Building Design
		private void UpdateBuildingDesignSettings()
		{
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.GT1)
				switch(this.m_design.GetJointCodeNumber())
				{
					case Data.JointCodeNumber.PN03200:
						break;
					
					case Data.JointCodeNumber.EURO:
						break;
					
					case Data.JointCodeNumber.CM66:
						break;
					
					case Data.JointCodeNumber.EURO2004:
						break;
					
					case Data.JointCodeNumber.EURO2004_POL:
						break;
					
					case Data.JointCodeNumber.EURO2004_ESP:
						break;
					
					case Data.JointCodeNumber.EURO2004_FRA:
					
					default:
						break;
				}
		}
		
		// < summary >
		// METHOD WHICH UPDATES LOCATION OF WINDOW IN BUILDING DESIGN
		// < /summary >
		public void UpdateFormLocation()
		{
			// RobotLayout.DialogLocation writes the position into m_data.Global.Location by ref,
			// and the form is then moved to those X and Y values. The location is therefore kept
			// in the shared data as well as on the form.
			RobotLayout.DialogLocation(this.m_design.RobotApp, ref this.m_data.Global.Location, false);
			this.m_dialog.Location = new global::System.Drawing.Point(this.m_data.Global.Location.X, this.m_data.Global.Location.Y);
		}
		
		private static void CheckBitmaps(string[] ids, bool check)
		{
			// Returns at once when check is false. Otherwise each id is looked up in the resource
			// manager; null entries are skipped, and an id with no resource throws, which stops
			// dialog creation.
			if (check == false)
				return;
			
			for(int i = 0; i < ids.Length; i++)
			{
				string strBmpId = ids[i];
				
				if (strBmpId != null)
				{
					object objC = REX.DSteelConnB2C.Properties.Resources.Manager.GetObject(strBmpId);
					
					// The exception is a plain System.Exception whose message names no id, so the
					// missing entry has to be found from the array that was being checked.
					if (objC == null)
						throw (new global::System.Exception("Non existing bitmap id!"));
				}
			}
		}
		
		public override void OnCreateDialogs()
		{
			base.OnCreateDialogs();
			
			// Needs m_mainControl to exist already, which means GetControl or GetMainControl must
			// have been called before this method.
			this.m_mainControl.SetImageList();
			
			// While this is false, every CheckBitmaps call below returns immediately. Setting it
			// to true checks each listed id against the resources as the dialogs are built.
			bool verifyBitmaps = false;
			
			string[] geometryBitmaps = new string[]{"Geom_BMP_web_to_angles",
			                              "Geom_BMP_flange_to_angles",
			                              "Geom_BMP_web_to_plates",
			                              "Geom_BMP_flange_to_plates",
			                              "Geom_BMP_web_to_seats",
			                              "Geom_BMP_flange_to_seats",
			                              "Geom_BMP_web_to_seatsT",
			                              "Geom_BMP_flange_to_seatsT",
			                              "Geom_BMP_web_to_seats_angles",
			                              "Geom_BMP_flange_to_seats_angles",
			                              "Geom_BMP_web_to_seatsT_angles",
			                              "Geom_BMP_flange_to_seatsT_angles",
			                              "Geom_BMP_web_to_brackets_angles",
			                              "Geom_BMP_flange_to_brackets_angles",
			                              "Geom_BMP_web_to_seats_plates",
			                              "Geom_BMP_flange_to_seats_plates",
			                              "Geom_BMP_web_to_seatsT_plates",
			                              "Geom_BMP_flange_to_seatsT",
			                              "Geom_BMP_web_to_brackets_plates",
			                              "Geom_BMP_flange_to_brackets_plates",
			                              "Geom_BMP_web_to_L_angles_R_angles",
			                              "Geom_BMP_web_to_L_plates_R_plates",
			                              "Geom_BMP_web_to_L_seats_R_seats",
			                              "Geom_BMP_web_to_L_seatsT_R_seatsT",
			                              "Geom_BMP_web_to_L_seats_angles_R_seats_angles",
			                              "Geom_BMP_web_to_L_seatsT_angles_R_seatsT_angles",
			                              "Geom_BMP_web_to_L_brackets_angles_R_brackets_angles",
			                              "Geom_BMP_web_to_L_seats_plates_R_seats_plates",
			                              "Geom_BMP_web_to_L_seatsT_plates_R_seatsT_plates",
			                              "Geom_BMP_web_to_L_brackets_plates_R_brackets_plates"};
			
			CheckBitmaps(geometryBitmaps, verifyBitmaps);
			
			string[] geometryTables = new string[]{"NULL",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "bc_web_R_table",
			                               "bc_flange_r_table",
			                               "bc_web_R_tableT",
			                               "bc_flange_r_tableT",
			                               "bc_web_R_table_angle",
			                               "bc_flange_r_table_plate",
			                               "bc_web_R_tableT_angle",
			                               "bc_flange_r_tableT_plate",
			                               "NULL",
			                               "NULL",
			                               "bc_web_R_table_plate",
			                               "bc_flange_r_table_plate",
			                               "bc_web_R_tableT_plate",
			                               "bc_flange_r_tableT_plate",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "bc_web_L_table_R_table",
			                               "bc_web_L_tableT_R_tableT",
			                               "bc_web_L_table_angle_R_table_angle",
			                               "bc_web_L_tableT_angle_R_tableT_angle",
			                               "NULL",
			                               "bc_web_L_table_plate_R_table_plate",
			                               "bc_web_L_tableT_plate_R_tableT_plate",
			                               "NULL"};
			
			CheckBitmaps(geometryTables, verifyBitmaps);
			
			// The selection page receives both arrays, and they hold 30 entries each.
			this.SelectElementControl = new UsrCtrlSelectElement(this, geometryBitmaps, geometryTables);
			
			string[] profileBitmaps = new string[]{"Column_Web_Profiles_BeamLeft",
			                               "Column_Web_Profiles_BeamRight",
			                               "Column_Flange_BeamRight",
			                               "Column_Web_Profiles_BeamLeft",
			                               "Column_Web_Profiles_BeamRight",
			                               "Column_Flange_BeamRight"};
			
			CheckBitmaps(profileBitmaps, verifyBitmaps);
			// Built with the shared data, its bitmap ids, the resource manager and the section
			// caption. It has to be created before the plate and angle pages, which link in its
			// section buttons.
			this.m_ctrlProfiles = new REX.DSteelConnComponents.UsrCtrlProfiles();
			this.m_ctrlProfiles.Initialize(this, this.GetBeamData(), profileBitmaps, REX.DSteelConnB2C.Properties.Resources.Manager, REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption());
			
			string[] plateWebLeftBitmaps = new string[]{"Plate_ColWeb_BMP_beam_left_bolted_one_sided",
			                               "Plate_ColWeb_BMP_beam_left_welded_one_sided",
			                               "Plate_ColWeb_BMP_beam_left_bolted",
			                               "Plate_ColWeb_BMP_beam_left_welded",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "NULL"};
			
			CheckBitmaps(plateWebLeftBitmaps, verifyBitmaps);
			
			string[] plateWebLeftCombos = new string[]{"Plate_ColWeb_Combo_bolted_left",
			                               "Plate_ColWeb_Combo_welded_left",
			                               "Plate_ColWeb_Combo_bolted_left",
			                               "Plate_ColWeb_Combo_welded_left",
			                               "Plate_ColWeb_Combo_bolted_left",
			                               "Plate_Colweb_Combo_welded_left"};
			
			CheckBitmaps(plateWebLeftCombos, verifyBitmaps);
			
			string[] plateWebRightBitmaps = new string[]{"Plate_ColWeb_BMP_beam_bolted_one_sided",
			                               "Plate_ColWeb_BMP_beam_welded_one_sided",
			                               "Plate_ColWeb_BMP_beam_bolted",
			                               "Plate_ColWeb_BMP_beam_welded",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "NULL"};
			
			CheckBitmaps(plateWebRightBitmaps, verifyBitmaps);
			
			string[] plateWebRightCombos = new string[]{"Plate_ColWeb_Combo_bolted",
			                               "Plate_ColWeb_Combo_welded",
			                               "Plate_ColWeb_Combo_bolted",
			                               "Plate_ColWeb_Combo_welded",
			                               "Plate_ColWeb_Combo_bolted",
			                               "Plate_Colweb_Combo_welded"};
			
			CheckBitmaps(plateWebRightCombos, verifyBitmaps);
			
			string[] plateFlangeBitmaps = new string[]{"Plate_ColFlange_BMP_beam_bolted_one_sided",
			                               "Plate_ColFlange_BMP_beam_welded_one_sided",
			                               "Plate_ColFlange_BMP_beam_bolted",
			                               "Plate_ColFlange_BMP_beam_welded",
			                               "NULL",
			                               "NULL",
			                               "NULL",
			                               "NULL"};
			
			CheckBitmaps(plateFlangeBitmaps, verifyBitmaps);
			
			string[] plateFlangeCombos = new string[]{"Plate_ColFlange_Combo_bolted",
			                               "Plate_ColFlange_Combo_welded",
			                               "Plate_ColFlange_Combo_bolted",
			                               "Plate_ColFlange_Combo_welded",
			                               "Plate_ColFlange_Combo_bolted",
			                               "Plate_ColFlange_Combo_welded"};
			
			CheckBitmaps(plateFlangeCombos, verifyBitmaps);
			
			if (this.GetBeamData().Selection.beamType == REX.DSteelConnBeamData.Data.SelectionParams.BeamType.I)
			{
				this.m_ctrlPlates = new UsrCtrlAngles(this, plateWebLeftBitmaps, plateWebRightBitmaps, plateWebLeftCombos, plateWebRightCombos,
				                                   this.GetBeamData(), Data.DialogType.plate,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			else
			{
				this.m_ctrlPlates = new UsrCtrlAngles(this, plateFlangeBitmaps, plateFlangeBitmaps, plateFlangeCombos, plateFlangeCombos,
				                                   this.GetBeamData(), Data.DialogType.plate,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			
			((UsrCtrlPlate)this.m_ctrlPlates.rightControl).SetProperties(this.m_ctrlProfiles.RightSectionButton);
			((UsrCtrlPlate)this.m_ctrlPlates.leftControl).SetProperties(this.m_ctrlProfiles.LeftSectionButton);
			
			string[] angleWebLeftBitmaps = new string[]{"Angle_ColWeb_BMP_col_welded_beam_welded_short_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_welded_beam_welded_long_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_short_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_long_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_short_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_long_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_short_arm_to_beam_left",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_long_arm_to_beam_left"};
			
			CheckBitmaps(angleWebLeftBitmaps, verifyBitmaps);
			
			string[] angleWebLeftCombos = new string[]{"Angle_ColWeb_Combo_bolted_to_col",
			                                "Angle_ColWeb_Combo_welded_to_col",
			                                "Angle_ColWeb_Combo_bolted_to_beam_left",
			                                "Angle_ColWeb_Combo_welded_to_beam_left",
			                                "Angle_ColWeb_Combo_long_arm_to_beam_left",
			                                "Angle_ColWeb_Combo_short_arm_to_beam_left",
			                                "Combo_Angle_Long",
			                                "Combo_Angle_Short"};
			
			CheckBitmaps(angleWebLeftCombos, verifyBitmaps);
			
			string[] angleWebRightCombos = new string[]{"Angle_ColWeb_Combo_bolted_to_col",
			                                "Angle_ColWeb_Combo_welded_to_col",
			                                "Angle_ColWeb_Combo_bolted_to_beam",
			                                "Angle_ColWeb_Combo_welded_to_beam",
			                                "Angle_ColWeb_Combo_long_arm_to_beam",
			                                "Angle_ColWeb_Combo_short_arm_to_beam",
			                                "Combo_Angle_Long",
			                                "Combo_Angle_Short"};
			
			CheckBitmaps(angleWebRightCombos, verifyBitmaps);
			
			string[] angleWebRightBitmaps = new string[]{"Angle_ColWeb_BMP_col_welded_beam_welded_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_welded_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_long_arm_to_beam"};
			
			CheckBitmaps(angleWebRightBitmaps, verifyBitmaps);
			
			string[] angleWebMainBitmaps = new string[]{"Angle_ColWeb_BMP_col_welded_beam_welded_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_welded_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_welded_beam_bolted_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_welded_long_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_short_arm_to_beam",
			                                "Angle_ColWeb_BMP_col_bolted_beam_bolted_long_arm_to_beam"};
			
			CheckBitmaps(angleWebMainBitmaps, verifyBitmaps);
			
			string[] angleFlangeBitmaps = new string[]{"Angle_ColFlange_BMP_col_welded_beam_welded_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_welded_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_bolted_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_bolted_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_welded_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_welded_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_bolted_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_bolted_long_arm_to_beam"};
			
			CheckBitmaps(angleFlangeBitmaps, verifyBitmaps);
			
			string[] angleFlangeMainBitmaps = new string[]{"Angle_ColFlange_BMP_col_welded_beam_welded_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_welded_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_bolted_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_welded_beam_bolted_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_welded_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_welded_long_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_bolted_short_arm_to_beam",
			                                "Angle_ColFlange_BMP_col_bolted_beam_bolted_long_arm_to_beam"};
			
			CheckBitmaps(angleFlangeMainBitmaps, verifyBitmaps);
			
			string[] angleFlangeCombos = new string[]{"Angle_ColFlange_Combo_bolted_to_col",
			                                "Angle_ColFlange_Combo_welded_to_col",
			                                "Angle_ColFlange_Combo_bolted_to_beam",
			                                "Angle_ColFlange_Combo_welded_to_beam",
			                                "Angle_ColFlange_Combo_long_arm_to_beam",
			                                "Angle_ColFlange_Combo_short_arm_to_beam",
			                                "Combo_Angle_Long",
			                                "Combo_Angle_Short"};
			
			CheckBitmaps(angleFlangeCombos, verifyBitmaps);
			
			// Angles use a longer constructor that takes a third bitmap set for the main side and
			// a single caption. After construction, the left and right controls are linked to the
			// profile section buttons in the same way as the plate page.
			if (this.GetBeamData().Selection.beamType == REX.DSteelConnBeamData.Data.SelectionParams.BeamType.I)
			{
				this.m_ctrlAngles = new UsrCtrlAngles(this, angleWebLeftBitmaps, angleWebRightBitmaps, angleWebMainBitmaps, angleWebLeftCombos, angleWebRightCombos,
				                                   this.GetBeamData(), Data.DialogType.angle,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			else
			{
				// For beams other than I, the flange bitmap set is passed for both left and right,
				// and the flange combos are also used for both sides.
				this.m_ctrlAngles = new UsrCtrlAngles(this, angleFlangeBitmaps, angleFlangeBitmaps, angleFlangeMainBitmaps, angleFlangeCombos, angleFlangeCombos,
				                                   this.GetBeamData(), Data.DialogType.angle,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			
			((UsrCtrlAngle)this.m_ctrlAngles.rightControl).SetProperties(this.m_ctrlProfiles.RightSectionButton);
			((UsrCtrlAngle)this.m_ctrlAngles.leftControl).SetProperties(this.m_ctrlProfiles.LeftSectionButton);
			
			string[] seatWebLeftBitmaps = new string[]{"SeatsLeft_ColWeb_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_bolted_main_welded_beam_Down_welded_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsLeft_ColWeb_Up_welded_main_welded_beam_Down_welded_main_welded_beam"};
			
			CheckBitmaps(seatWebLeftBitmaps, verifyBitmaps);
			
			string[] seatFlangeBitmaps = new string[]{"SeatsRight_ColFlange_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_bolted_main_welded_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColFlange_Up_welded_main_welded_beam_Down_welded_main_welded_beam"};
			
			CheckBitmaps(seatFlangeBitmaps, verifyBitmaps);
			
			string[] seatWebRightBitmaps = new string[]{"SeatsRight_ColWeb_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_bolted_main_welded_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_bolted_beam_Down_welded_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_welded_beam_Down_bolted_main_welded_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_welded_beam_Down_welded_main_bolted_beam",
			                                "SeatsRight_ColWeb_Up_welded_main_welded_beam_Down_welded_main_welded_beam"};
			
			CheckBitmaps(seatWebRightBitmaps, verifyBitmaps);
			
			string[] seatCombos = new string[]{"combo_column_web_bolts_table_up",
			                                "combo_column_web_welds_table_up",
			                                "combo_bolts_table_beam_right",
			                                "combo_welds_table_beam_right",
			                                "combo_column_web_table_up_pos_short_beam_right",
			                                "combo_column_web_table_up_pos_long_beam_right"};
			
			CheckBitmaps(seatCombos, verifyBitmaps);
			
			// The seat page passes the single seatCombos array in the third position and null in
			// the fourth, for either beam type.
			if (this.GetBeamData().Selection.beamType == Data.SelectionParams.BeamType.I)
			{
				this.m_ctrlSeats = new UsrCtrlAngles(this, seatWebLeftBitmaps, seatWebRightBitmaps, seatCombos, null,
				                                   this.GetBeamData(), Data.DialogType.seat,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			else
			{
				this.m_ctrlSeats = new UsrCtrlAngles(this, seatFlangeBitmaps, seatFlangeBitmaps, seatCombos, null,
				                                   this.GetBeamData(), Data.DialogType.seat,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			}
			
			string[] bracketLeftBitmaps = new string[]{"Brackets_bracket_up_bolted_beam_left",
			                                "Brackets_bracket_up_welded_beam_left",
			                                "Brackets_bracket_down_bolted_beam_left",
			                                "Brackets_bracket_down_welded_beam_left"};
			
			CheckBitmaps(bracketLeftBitmaps, verifyBitmaps);
			
			string[] bracketRightBitmaps = new string[]{"Brackets_bracket_up_bolted_beam_right",
			                                "Brackets_bracket_up_welded_beam_right",
			                                "Brackets_bracket_down_bolted_beam_right",
			                                "Brackets_bracket_down_welded_beam_right"};
			
			CheckBitmaps(bracketRightBitmaps, verifyBitmaps);
			
			string[] bracketLeftCombos = new string[]{"combo_bolts_bracket_beam_right", "combo_welds_bracket_beam_right"};
			
			CheckBitmaps(bracketLeftCombos, verifyBitmaps);
			
			string[] bracketRightCombos = new string[]{"combo_bolts_bracket_beam_right", "combo_welds_bracket_beam_right"};
			
			CheckBitmaps(bracketRightCombos, verifyBitmaps);
			
			// Brackets use the same left and right sets whatever the beam type.
			this.m_ctrlBrackets = new UsrCtrlAngles(this, bracketLeftBitmaps, bracketRightBitmaps, bracketLeftCombos, bracketRightCombos,
			                                   this.GetBeamData(), Data.DialogType.bracket,
			                                   REX.DSteelConnB2C.Properties.Resources.Manager,
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			
			string[] angleBoltBitmaps = new string[]{"Column_Web_Bolts_Angle_BeamLeft",
			                                "Column_Web_Bolts_Main_Angle",
			                                "Column_Web_Bolts_Angle_Beam",
			                                "Column_Flange_Bolts_Main_Angle",
			                                "Column_Flange_Bolts_Angle_Beam",
			                                "Column_Web_Bolts_Main_Angle_Short_CM66",
			                                "Column_Web_Bolts_Main_Angle_Long_CM66",
			                                "Column_Web_Bolts_Angle_Short_Beam_CM66",
			                                "Column_Web_Bolts_Angle_Long_Beam_CM66",
			                                "Column_Flange_Bolts_Main_Angle_Short_CM66",
			                                "Column_Flange_Bolts_Main_Angle_Long_CM66",
			                                "Column_Flange_Bolts_Angle_Short_Beam_CM66",
			                                "Column_Flange_Bolts_Angle_Long_Beam_CM66"};
			
			CheckBitmaps(angleBoltBitmaps, verifyBitmaps);
			
			// Each of the four bolt pages passes one bitmap array and null for the other three
			// array arguments.
			this.m_ctrlAngleBolts = new UsrCtrlAngles(this, angleBoltBitmaps, null, null, null,
			                                   this.GetBeamData(), Data.DialogType.angle_bolts,
			                                   REX.DSteelConnB2C.Properties.Resources.Manager,
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			
			string[] plateBoltBitmaps = new string[]{"Column_Web_Bolts_Plate_BeamLeft",
			                                "NULL",
			                                "Column_Web_Bolts_Plate_Beam",
			                                "NULL",
			                                "Column_Flange_Bolts_Plate_Beam"};
			
			CheckBitmaps(plateBoltBitmaps, verifyBitmaps);
			this.m_ctrlPlateBolts = new UsrCtrlAngles(this, plateBoltBitmaps, null, null, null,
			                                   this.GetBeamData(), Data.DialogType.plate_bolts,
			                                   REX.DSteelConnB2C.Properties.Resources.Manager,
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			
			string[] seatBoltBitmaps = new string[]{"Bolts_Seat_BeamLeft",
			                                "Bolts_Main_SeatL",
			                                "Bolts_Seat_BeamRight",
			                                "Bolts_Main_SeatL",
			                                "Bolts_Seat_BeamRight"};
			
			CheckBitmaps(seatBoltBitmaps, verifyBitmaps);
			
			this.m_ctrlSeatBolts = new UsrCtrlAngles(this, seatBoltBitmaps, null, null, null,
			                                   this.GetBeamData(), Data.DialogType.seat_bolts,
			                                   REX.DSteelConnB2C.Properties.Resources.Manager,
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			
			string[] bracketBoltBitmaps = new string[]{"Bolts_Bracket_BeamLeft",
			                                "Bolts_Bracket_BeamLeft",
			                                "Bolts_Bracket_BeamRight",
			                                "Bolts_Bracket_BeamRight",
			                                "Bolts_Bracket_BeamRight"};
			
			CheckBitmaps(bracketBoltBitmaps, verifyBitmaps);
			
			this.m_ctrlBracketBolts = new UsrCtrlAngles(this, bracketBoltBitmaps, null, null, null,
			                                   this.GetBeamData(), Data.DialogType.bracket_bolts,
			                                   REX.DSteelConnB2C.Properties.Resources.Manager,
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption(),
			                                   REX.DSteelConnB2C.Resources.Strings.Texts.ComponentCaption());
			
			string[] weldWebLeftBitmaps = new string[]{"Welds_Butt_Plate_ColWeb_beam_left_bolted",
			                                "Welds_Butt_Plate_ColWeb_beam_left",
			                                "Welds_Fillet_Plate_ColWeb_beam_left_bolted",
			                                "Welds_Fillet_Plate_ColWeb_beam_left",
			                                "Welds_Angle_ColWeb_beam_left",
			                                "Welds_Angle_Bolted_ColWeb_beam_left",
			                                "Welds_Angle_ColWeb_beam_left",
			                                "NULL",
			                                "NULL"};
			
			CheckBitmaps(weldWebLeftBitmaps, verifyBitmaps);
			
			string[] weldWebRightBitmaps = new string[]{"Welds_Butt_Plate_ColWeb_beam_right_bolted",
			                                "Welds_Butt_Plate_ColWeb_beam_right",
			                                "Welds_Fillet_Plate_ColWeb_beam_right_bolted",
			                                "Welds_Fillet_Plate_ColWeb_beam_right",
			                                "Welds_Angle_ColWeb_beam_right_bolted",
			                                "Welds_Angle_Bolted_ColWeb_beam_right",
			                                "Welds_Angle_ColWeb_beam_right",
			                                "NULL",
			                                "NULL"};
			
			CheckBitmaps(weldWebRightBitmaps, verifyBitmaps);
			
			string[] weldFlangeLeftBitmaps = new string[]{"Welds_Butt_Plate_ColFlange_beam_left",
			                                "Welds_Butt_Plate_ColFlange_beam_left",
			                                "Welds_Fillet_Plate_ColFlange_beam_left",
			                                "Welds_Fillet_Plate_ColFlange_beam_left",
			                                "Welds_Angle_ColFlange_beam_left",
			                                "Welds_Angle_ColFlange_beam_left",
			                                "Welds_Angle_ColFlange_beam_left",
			                                "NULL",
			                                "NULL"};
			
			CheckBitmaps(weldFlangeLeftBitmaps, verifyBitmaps);
			
			string[] weldFlangeRightBitmaps = new string[]{"Welds_Butt_Plate_ColFlange_beam_right_bolted",
			                                "Welds_Butt_Plate_ColFlange_beam_right",
			                                "Welds_Fillet_Plate_ColFlange_beam_right_bolted",
			                                "Welds_Fillet_Plate_ColFlange_beam_right",
			                                "Welds_Angle_ColFlange_beam_right_bolted",
			                                "Welds_Angle_Bolted_ColFlange_beam_right",
			                                "Welds_Angle_ColFlange_beam_right",
			                                "NULL",
			                                "NULL"};
			
			CheckBitmaps(weldFlangeRightBitmaps, verifyBitmaps);
			
			if (this.GetBeamData().Selection.beamType == REX.DSteelConnBeamData.Data.SelectionParams.BeamType.I)
			{
				this.m_ctrlWelds = new UsrCtrlAngles(this, weldWebLeftBitmaps, weldWebRightBitmaps, null, null,
				                                   this.GetBeamData(), Data.DialogType.weld,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.WeldsCaption());
			}
			else
			{
				this.m_ctrlWelds = new UsrCtrlAngles(this, weldFlangeLeftBitmaps, weldFlangeRightBitmaps, null, null,
				                                   this.GetBeamData(), Data.DialogType.weld,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.WeldsCaption());
			}
			
			string[] sbWeldWebLeftBitmaps = new string[]{"Welds_Seats_ColWeb_beam_left",
			                                "Welds_Butt_Bracket_Up_ColWeb_bolted_beam_left",
			                                "Welds_Fillet_Bracket_Up_ColWeb_bolted_beam_left",
			                                "Welds_Butt_Bracket_Up_ColWeb_welded_beam_left",
			                                "Welds_Fillet_Bracket_Up_ColWeb_welded_beam_left",
			                                "Welds_Butt_Bracket_Down_ColWeb_bolted_beam_left",
			                                "Welds_Fillet_Bracket_Down_ColWeb_bolted_beam_left",
			                                "Welds_Butt_Bracket_Down_ColWeb_welded_beam_left",
			                                "Welds_Fillet_Bracket_Down_ColWeb_welded_beam_left"};
			
			CheckBitmaps(sbWeldWebLeftBitmaps, verifyBitmaps);
			
			string[] sbWeldWebRightBitmaps = new string[]{"Welds_Seats_ColWeb_beam_right",
			                                "Welds_Butt_Bracket_Up_ColWeb_bolted_beam_right",
			                                "Welds_Fillet_Bracket_Up_ColWeb_bolted_beam_right",
			                                "Welds_Butt_Bracket_Up_ColWeb_welded_beam_right",
			                                "Welds_Fillet_Bracket_Up_ColWeb_welded_beam_right",
			                                "Welds_Butt_Bracket_Down_ColWeb_bolted_beam_right",
			                                "Welds_Fillet_Bracket_Down_ColWeb_bolted_beam_right",
			                                "Welds_Butt_Bracket_Down_ColWeb_welded_beam_right",
			                                "Welds_Fillet_Bracket_Down_ColWeb_welded_beam_right"};
			
			CheckBitmaps(sbWeldWebLeftBitmaps, verifyBitmaps);
			
			string[] sbWeldFlangeLeftBitmaps = new string[]{"Welds_Seats_ColFlange_beam_left",
			                                "NULL",
			                                "NULL",
			                                "NULL",
			                                "NULL",
			                                "NULL",
			                                "NULL",
			                                "NULL",
			                                "NULL"};
			
			CheckBitmaps(sbWeldFlangeLeftBitmaps, verifyBitmaps);
			
			string[] sbWeldFlangeRightBitmaps = new string[]{"Welds_Seats_ColFlange_beam_right",
			                                "Welds_Butt_Bracket_Up_ColFlange_bolted_beam_right",
			                                "Welds_Fillet_Bracket_Up_ColFlange_bolted_beam_right",
			                                "Welds_Butt_Bracket_Up_ColFlange_welded_beam_right",
			                                "Welds_Fillet_Bracket_Up_ColFlange_welded_beam_right",
			                                "Welds_Butt_Bracket_Down_ColFlange_bolted_beam_right",
			                                "Welds_Fillet_Bracket_Down_ColFlange_bolted_beam_right",
			                                "Welds_Butt_Bracket_Down_ColFlange_welded_beam_right",
			                                "Welds_Fillet_Bracket_Down_ColFlange_welded_beam_right"};
			
			CheckBitmaps(sbWeldFlangeRightBitmaps, verifyBitmaps);
			
			// The seat and bracket weld page is chosen by beam type like the other pages, and it
			// uses the section caption for both caption arguments.
			if (this.GetBeamData().Selection.beamType == REX.DSteelConnBeamData.Data.SelectionParams.BeamType.I)
			{
				this.m_ctrlWeldsSB = new UsrCtrlAngles(this, sbWeldWebLeftBitmaps, sbWeldWebRightBitmaps, null, null,
				                                   this.GetBeamData(), Data.DialogType.sb_weld,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption());
			}
			else
			{
				this.m_ctrlWeldsSB = new UsrCtrlAngles(this, sbWeldFlangeLeftBitmaps, sbWeldFlangeRightBitmaps, null, null,
				                                   this.GetBeamData(), Data.DialogType.sb_weld,
				                                   REX.DSteelConnB2C.Properties.Resources.Manager,
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption(),
				                                   REX.DSteelConnB2C.Resources.Strings.Texts.SectionCaption());
			}
			
			this.UpdateCodeSettings();
		}
	}
}
