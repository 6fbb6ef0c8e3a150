/*
 * Runs the dialog for a beam-to-girder steel joint as a REX extension. It builds one group control
 * per layout page from lists of resource ids, shows or hides those pages from the joint selection,
 * and moves values between the dialogs, the shared Data object and a BeamGirderJointExtension
 * model that reads from and saves to Robot. The framework overrides share the fields: the model is
 * built on create, the controls when dialogs are created, and the layout and data methods only
 * work once those controls exist. Command answers Robot notifications by reinitialising the model
 * and refilling the dialogs. Two flags, settingDialogs and savingJoint, stop nested refreshes
 * while dialogs are filled or a joint is being saved.
 */
using RobotOM;
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Robot.Layout;
using REX.Common.Robot.Tools;
using REX.DSteelConnB2G.Resources.Dialogs;
using REX.DSteelConnB2G.Resources.Strings;
using REX.DSteelConnB2G.Properties;
using REX.DSteelConnBeamData;
using REX.DSteelConnComponents;
using SteelConnBeamJoints;

namespace App.SteelConnection
{
    /// <summary>
    /// Holds one control per layout page. The same UsrCtrlAngles class serves angles, plates,
    /// stiffeners, seats, welds and every bolt group; each is told its group by the Data.DialogType
    /// passed when it is built. Its leftControl, rightControl and, where used, mainControl are cast
    /// to the concrete dialog type only at the point of use.
    /// </summary>
    internal sealed class SteelConnectionExtension : REXExtension, RassExtensionInterface
    {
               /// <summary>
               /// Stays null until OnCreateDialogs constructs it. GetSelectElementControl returns
               /// this same reference, and SetAllDialogs, OnSetData and OnCreateLayout dereference
               /// it without a check.
               /// </summary>
               public UsrCtrlSelectElement SelectElementControl;
        /// <summary>
        /// One Data instance, created in the constructor and passed to profilesControl and to each
        /// UsrCtrlAngles, so every dialog edits the same joint data. GetJointData and GetData both
        /// return it.
        /// </summary>
        Data data;
        /// <summary>
        /// Created in the constructor. GetResults returns it as the framework type REXResults, and
        /// GetResults2 returns it with its own type.
        /// </summary>
        ConnectionResults results;
		/// <summary>
		/// Created on first call to GetForm. UpdateFormTitle and PositionFormDialog write to it
		/// without a null check, so GetForm has to run before either of them.
		/// </summary>
		MainForm mainForm;
        /// <summary>
        /// Created on first call to GetMainControl. OnCreateDialogs and the RASS:Refresh handler
        /// call SetImageList on it directly, so it must already exist when they run.
        /// </summary>
        MainControl mainControl;

		/// <summary>
		/// Joint model tied to Robot. It is assigned only in OnCreate and only for the
		/// REXRobot_SteelConnections product, so for any other product it stays null.
		/// </summary>
		BeamGirderJointExtension model;
        /// <summary>
        /// Built before the angle and plate controls in OnCreateDialogs, because their
        /// SetProperties calls read its LeftSectionButton and RightSectionButton.
        /// </summary>
        UsrCtrlProfiles profilesControl;
        /// <summary>
        /// The group controls below are all built in OnCreateDialogs. Angle bolts and seat bolts
        /// also use a mainControl, and seat bolts cast their sides to UsrCtrlBoltsSeatsBrackets,
        /// which holds separate upper and lower dialogs.
        /// </summary>
        UsrCtrlAngles anglesControl;
        UsrCtrlAngles plateControl;
        UsrCtrlAngles stiffenersControl;
        UsrCtrlAngles seatsControl;
        UsrCtrlAngles weldsControl;
        UsrCtrlAngles seatWeldsControl;
        UsrCtrlAngles angleBoltsControl;
        UsrCtrlAngles plateBoltsControl;
        UsrCtrlAngles stiffBoltsControl;
        UsrCtrlAngles seatBoltsControl;

        bool settingDialogs;
		/// <summary>
		/// True only around model.SaveJoint in OnRun. While it is set, Command ignores a
		/// RASS:Refresh notification, so a refresh raised during the save does not reinitialise the
		/// joint that is being written.
		/// </summary>
		bool savingJoint;

        /// <summary>
        /// Only data and results are created here. The model, form, main control and every dialog
        /// control are created later, by OnCreate, GetForm, GetMainControl and OnCreateDialogs.
        /// </summary>
        public SteelConnectionExtension(REXApplication App)
            : base(App)
        {
			data = new Data(this);
			results = new ConnectionResults(this);

			savingJoint = false;
        }

		/// <summary>
		/// Returns null unless OnCreate ran for the steel connections product. Every Get accessor
		/// in the Layout region goes through this call.
		/// </summary>
		public BeamGirderJointExtension GetModel()
		{
			return model;
		}
        public UsrCtrlSelectElement GetSelectElementControl()
        {
			return SelectElementControl;
		}
        /// <summary>
        /// The angle and plate accessors return null until OnCreateDialogs has built the controls.
        /// </summary>
        public UsrCtrlAngles GetAngleControl()
        {
			return anglesControl;
		}

        public UsrCtrlAngles GetPlateControl()
        {
			return plateControl;
		}
		#region Fill data

        
        /// <summary>
        /// Calls SetDist_e1 on each bolt dialog: left and right plate bolts, left, right and main
        /// angle bolts, left and right stiffener bolts, and the upper and lower seat bolts on both
        /// sides. The main seat bolt dialogs call SetDist_e2 instead. Every cast needs
        /// OnCreateDialogs to have built the controls.
        /// </summary>
        public void SetE1()
        {
			UsrCtrlBolts plateBoltsLeft = (UsrCtrlBolts)plateBoltsControl.leftControl;
            plateBoltsLeft.SetDist_e1();
			UsrCtrlBolts plateBoltsRight = (UsrCtrlBolts)plateBoltsControl.rightControl;
            plateBoltsRight.SetDist_e1();
			UsrCtrlBolts angleBoltsLeft = (UsrCtrlBolts)angleBoltsControl.leftControl;
            angleBoltsLeft.SetDist_e1();
			UsrCtrlBolts angleBoltsRight = (UsrCtrlBolts)angleBoltsControl.rightControl;
            angleBoltsRight.SetDist_e1();
			UsrCtrlBolts angleBoltsMain = (UsrCtrlBolts)angleBoltsControl.mainControl;
            angleBoltsMain.SetDist_e1();
			UsrCtrlBolts stiffBoltsLeft = (UsrCtrlBolts)stiffBoltsControl.leftControl;
            stiffBoltsLeft.SetDist_e1();
			UsrCtrlBolts stiffBoltsRight = (UsrCtrlBolts)stiffBoltsControl.rightControl;
            stiffBoltsRight.SetDist_e1();
			// Each seat side holds an upper and a lower sub-dialog. The same leftControl is cast
			// twice so that both sub-dialogs are reset.
			UsrCtrlBoltsSeatsBrackets seatBoltsLeftUp = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.leftControl;
            seatBoltsLeftUp.UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			UsrCtrlBoltsSeatsBrackets seatBoltsLeftDown = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.leftControl;
            seatBoltsLeftDown.UsrCtrlBoltsDownSeatBracket.SetDist_e1();
			// On the main seat side it is the e2 distance that is set, for both the upper and the
			// lower dialog.
			UsrCtrlBoltsSeatsBrackets seatBoltsMainUp = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.mainControl;
            seatBoltsMainUp.UsrCtrlBoltsUpSeatBracket.SetDist_e2();
			UsrCtrlBoltsSeatsBrackets seatBoltsMainDown = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.mainControl;
            seatBoltsMainDown.UsrCtrlBoltsDownSeatBracket.SetDist_e2();
			UsrCtrlBoltsSeatsBrackets seatBoltsRightUp = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.rightControl;
            seatBoltsRightUp.UsrCtrlBoltsUpSeatBracket.SetDist_e1();
			UsrCtrlBoltsSeatsBrackets seatBoltsRightDown = (UsrCtrlBoltsSeatsBrackets)seatBoltsControl.rightControl;
            seatBoltsRightDown.UsrCtrlBoltsDownSeatBracket.SetDist_e1();
		}

		/// <summary>
		/// Copies the right beam's settings onto the left. The copy of angles, seats, welds and
		/// bolts follows the stored Selection.symmetrical flag, while the enabling of the left
		/// controls at the end follows the argument; OnRun passes that same flag. Example: with
		/// symmetrical true, every right-side part is copied and the left dialogs are disabled.
		/// With false, the Robot read and the profile, stiffener and plate copies still run, and
		/// the left dialogs are enabled.
		/// </summary>
		public void CopyRightToLeft(bool symmetrical)
		{
            // Only with the steel connections host, the right beam profile's section data is read
            // through RobotDataManagers into Data.BeamLeft. The read uses the current units and
            // the DefType of the model's connection info.
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
            {
                RobotApplication oApplication = base.Robot.RobotApplication as RobotApplication;
				RobotDataManagers.ReadSectionData(model.GetRightBeamProfile(), ref this.GetJointData().BeamLeft, oApplication, this.Units, ((IRJointConnectionInfo)model.GetConnectionInfo()).DefType);
            }
            this.profilesControl.CopyRightToLeft();
			this.SelectElementControl.geometryControl.SetDialog();
            this.stiffenersControl.CopyRightToLeft();
            this.plateControl.CopyRightToLeft();
            if (this.GetJointData().Selection.symmetrical)
            {
				// SetData on the right angle dialog runs before the Copy calls below, so the
				// AngleRight values copied to the left are the ones present after that call.
				UsrCtrlAngle rightAngle = (UsrCtrlAngle)this.anglesControl.rightControl;
                rightAngle.SetData();
				// Each left data object copies from its right counterpart. Upper and lower seat
				// bolts are copied as separate sets.
				this.GetJointData().AngleLeft.Copy(this.GetJointData().AngleRight);
                this.GetJointData().AngleBoltsLeft.Copy(this.GetJointData().AngleBoltsRight);
                this.GetJointData().SBWeldsLeft.Copy(this.GetJointData().SBWeldsRight);
                this.GetJointData().SeatBoltsLowerLeft.Copy(this.GetJointData().SeatBoltsLowerRight);
                this.GetJointData().SeatBoltsUpperLeft.Copy(this.GetJointData().SeatBoltsUpperRight);
                this.GetJointData().SeatLeft.Copy(this.GetJointData().SeatRight);
                this.GetJointData().StiffBoltsLeft.Copy(this.GetJointData().StiffBoltsRight);
                this.GetJointData().WeldsLeft.Copy(this.GetJointData().WeldsRight);
                // Skipped while SetAllDialogs is running, since that pass refills every group
                // control on its own.
                if (!this.settingDialogs)
                {
					// The left angle dialog is refilled from the model's connection info and left
					// angle profile, so model must be set here.
					UsrCtrlAngle leftAngle = (UsrCtrlAngle)this.anglesControl.leftControl;
                    leftAngle.SetDialog(this.GetJointInfo(), this.GetLeftAngle());
                    ((UsrCtrlSeats)this.seatsControl.leftControl).SetDialog();
                    ((UsrCtrlWelds)this.weldsControl.leftControl).SetDialog();
					UsrCtrlSeatsBracketsWelds leftSeatWelds = (UsrCtrlSeatsBracketsWelds)this.seatWeldsControl.leftControl;
                    leftSeatWelds.SetDialog();
					UsrCtrlBolts leftAngleBolts = (UsrCtrlBolts)this.angleBoltsControl.leftControl;
                    leftAngleBolts.SetDialog();
					UsrCtrlBolts leftPlateBolts = (UsrCtrlBolts)this.plateBoltsControl.leftControl;
                    leftPlateBolts.SetDialog();
					UsrCtrlBolts leftStiffBolts = (UsrCtrlBolts)this.stiffBoltsControl.leftControl;
                    leftStiffBolts.SetDialog();
					UsrCtrlBoltsSeatsBrackets leftSeatBolts = (UsrCtrlBoltsSeatsBrackets)this.seatBoltsControl.leftControl;
                    leftSeatBolts.SetDialog();
                }
            }
            // Runs whether or not any data was copied above: the left dialogs of all eight groups
            // are disabled for a symmetrical joint and enabled otherwise.
            UsrCtrlAngle leftAngleControl = (UsrCtrlAngle)this.anglesControl.leftControl;
            leftAngleControl.EnableControls(!symmetrical);
			UsrCtrlSeats leftSeatsControl = (UsrCtrlSeats)this.seatsControl.leftControl;
            leftSeatsControl.EnableControls(!symmetrical);
			UsrCtrlWelds leftWeldsControl = (UsrCtrlWelds)this.weldsControl.leftControl;
            leftWeldsControl.EnableControls(!symmetrical);
			UsrCtrlSeatsBracketsWelds leftSeatWeldsControl = (UsrCtrlSeatsBracketsWelds)this.seatWeldsControl.leftControl;
            leftSeatWeldsControl.EnableControls(!symmetrical);
			UsrCtrlBolts leftAngleBoltsControl = (UsrCtrlBolts)this.angleBoltsControl.leftControl;
            leftAngleBoltsControl.EnableControls(!symmetrical);
			UsrCtrlBolts leftPlateBoltsControl = (UsrCtrlBolts)this.plateBoltsControl.leftControl;
            leftPlateBoltsControl.EnableControls(!symmetrical);
			UsrCtrlBolts leftStiffBoltsControl = (UsrCtrlBolts)this.stiffBoltsControl.leftControl;
            leftStiffBoltsControl.EnableControls(!symmetrical);
			UsrCtrlBoltsSeatsBrackets leftSeatBoltsControl = (UsrCtrlBoltsSeatsBrackets)this.seatBoltsControl.leftControl;
            leftSeatBoltsControl.EnableControls(!symmetrical);
        }

		#endregion Fill data

		#region Layout

		/// <summary>
		/// Shows or hides each layout page, using the joint selection and the pages that the angle
		/// and seat group controls report as visible. It then sets the welds page description,
		/// keeps the current page if it is still visible or falls back to the selection page, and
		/// finally calls Layout.Update.
		/// </summary>
		public void SetVisibleLayouts()
		{
			// The current page is captured before any visibility changes so that it can be
			// restored at the end.
			REXLayoutItem current = Layout.Current;
			string text = "";
			// The selection page is always visible, which makes it a valid fallback page below.
			this.Layout.GetItem(Data.LNames.selection.ToString()).Visible = true;
			// The angles, plate, seats and stiffeners pages follow their selection flags directly.
			this.Layout.GetItem(Data.LNames.angles.ToString()).Visible = this.GetJointData().Selection.angle;
			this.Layout.GetItem(Data.LNames.plate.ToString()).Visible = this.GetJointData().Selection.plate;
			this.Layout.GetItem(Data.LNames.seats.ToString()).Visible = this.GetJointData().Selection.seat;
			this.Layout.GetItem(Data.LNames.stiffeners.ToString()).Visible = this.GetJointData().Selection.stiff;
			// The welds page is shown when the angle group reports a weld page on either side, or
			// when a plate is selected.
			bool visible = this.anglesControl.IsPageVisible(Data.DialogType.weld, Data.Side.left) || this.anglesControl.IsPageVisible(Data.DialogType.weld, Data.Side.right);
			bool plate = this.GetJointData().Selection.plate;
			this.Layout.GetItem(Data.LNames.welds.ToString()).Visible = (visible || plate);
			// Later checks overwrite earlier ones, so stiffener wins over plate and plate over
			// angle. Example: with angle and plate both selected, the plate text is used. With
			// none of the three selected, the description is the empty string.
			if (this.GetJointData().Selection.angle)
			{
				text = Texts.AngleWeldsDescription();
			}
			if (this.GetJointData().Selection.plate)
			{
				text = Texts.PlateWeldsDescription();
			}
			if (this.GetJointData().Selection.stiff)
			{
				text = Texts.StiffenerWeldsDescription();
			}
			this.Layout.GetItem(Data.LNames.welds.ToString()).Description = text;
			// Seat-bracket welds and angle bolts are visible if the page is visible on any of
			// left, main or right. Plate and stiffener bolts only check left and right.
			this.Layout.GetItem(Data.LNames.sb_welds.ToString()).Visible = (this.anglesControl.IsPageVisible(Data.DialogType.sb_weld, Data.Side.left) || this.anglesControl.IsPageVisible(Data.DialogType.sb_weld, Data.Side.main) || this.anglesControl.IsPageVisible(Data.DialogType.sb_weld, Data.Side.right));
			bool angleBoltsVisible = this.anglesControl.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.left) || this.anglesControl.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.main) || this.anglesControl.IsPageVisible(Data.DialogType.angle_bolts, Data.Side.right);
			this.Layout.GetItem(Data.LNames.angle_bolts.ToString()).Visible = angleBoltsVisible;
			this.Layout.GetItem(Data.LNames.plate_bolts.ToString()).Visible = (this.anglesControl.IsPageVisible(Data.DialogType.plate_bolts, Data.Side.left) || this.anglesControl.IsPageVisible(Data.DialogType.plate_bolts, Data.Side.right));
			this.Layout.GetItem(Data.LNames.stiff_bolts.ToString()).Visible = (this.anglesControl.IsPageVisible(Data.DialogType.stiff_bolts, Data.Side.left) || this.anglesControl.IsPageVisible(Data.DialogType.stiff_bolts, Data.Side.right));
			// Seat bolt visibility is asked of seatsControl, while every other weld and bolt page
			// queries anglesControl.
			this.Layout.GetItem(Data.LNames.seat_bolts.ToString()).Visible = (this.seatsControl.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.left) || this.seatsControl.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.main) || this.seatsControl.IsPageVisible(Data.DialogType.seat_bolts, Data.Side.right));
			// current may be null when no page has been selected yet. It is checked first, so the
			// lookup by name only runs for an existing page.
			if (current != null && this.Layout.GetItem(current.Name).Visible)
			{
				Layout.SelectLayout(current.Name);
			}
			else
			{
				Layout.SelectLayout(Data.LNames.selection.ToString());
			}
			Layout.Update();
		}

		/// <summary>
		/// These accessors read straight from the model's girder, casting the girder and its parts
		/// to Robot joint interfaces. Each one needs model to be set, and an explicit cast fails
		/// with InvalidCastException if an element is of another type.
		/// </summary>
		public RJointProfile GetMainProfile()
		{
			return this.GetModel().GetGirderProfile();
		}
		/// <summary>
		/// The left and right angle profiles are reached through the angle element that each girder
		/// angle wraps.
		/// </summary>
		public RJointProfile GetLeftAngle()
		{
			return ((IRJointAngle)((IRJointBeamGirderAngle)((IRJointBeamGirder)this.GetModel().GetGirder()).AngleLeft).Element).Profile;
		}
		public RJointProfile GetRightAngle()
		{
			return ((IRJointAngle)((IRJointBeamGirderAngle)((IRJointBeamGirder)this.GetModel().GetGirder()).AngleRight).Element).Profile;
		}
		public RJointConnectionInfo GetJointInfo()
		{
			return this.GetModel().GetConnectionInfo();
		}
		/// <summary>
		/// GetLUSeat reads SeatLeftUp, GetLLSeat reads SeatLeftDown, GetRUSeat reads SeatRightUp
		/// and GetRLSeat reads SeatRightDown; each returns that seat's profile.
		/// </summary>
		public RJointProfile GetLUSeat()
		{
			return ((IRJointBeamGirderSeat)((IRJointBeamGirder)this.GetModel().GetGirder()).SeatLeftUp).Profile;
		}
		public RJointProfile GetLLSeat()
		{
			return ((IRJointBeamGirderSeat)((IRJointBeamGirder)this.GetModel().GetGirder()).SeatLeftDown).Profile;
		}
		public RJointProfile GetRUSeat()
		{
			return ((IRJointBeamGirderSeat)((IRJointBeamGirder)this.GetModel().GetGirder()).SeatRightUp).Profile;
		}
		public RJointProfile GetRLSeat()
		{
			return ((IRJointBeamGirderSeat)((IRJointBeamGirder)this.GetModel().GetGirder()).SeatRightDown).Profile;
		}
		/// <summary>
		/// Applies the switch only to the right and main angle bolt dialogs and leaves the left one
		/// unchanged. It then calls SetDialog on those two so that they redisplay after the change.
		/// </summary>
		public void SwitchRowsWithColumns(bool switchRows)
		{
			((UsrCtrlBolts)this.angleBoltsControl.rightControl).SwitchRowsWithColumns(switchRows);
			((UsrCtrlBolts)this.angleBoltsControl.mainControl).SwitchRowsWithColumns(switchRows);
			((UsrCtrlBolts)this.angleBoltsControl.rightControl).SetDialog();
			((UsrCtrlBolts)this.angleBoltsControl.mainControl).SetDialog();
		}
		#endregion Layout
        #region Events
		/// <summary>
		/// For the steel connections product, the model is built and filled from Robot before any
		/// dialog exists. For other products model stays null, and several later methods guard
		/// their model calls with the same product check.
		/// </summary>
		public override void OnCreate()
		{
			base.OnCreate();
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
				this.model = new BeamGirderJointExtension(this);
				this.model.RefreshFromRobot();
			}
		}
		/// <summary>
		/// Needs OnCreateDialogs to have built every control. Each control gets its layout and is
		/// hidden, the print commands are removed, and then twelve pages are registered with
		/// indices 0 to 11. Each page is keyed by a Data.LNames name, which SetVisibleLayouts and
		/// OnSetDialogs use to find or select it.
		/// </summary>
		public override void OnCreateLayout()
		{
            base.OnCreateLayout();
			SelectElementControl.SetLayout();
            profilesControl.SetLayout();
            anglesControl.SetLayout();
            plateControl.SetLayout();
            stiffenersControl.SetLayout();
            weldsControl.SetLayout();
            seatWeldsControl.SetLayout();
            seatsControl.SetLayout();
            stiffBoltsControl.SetLayout();
            plateBoltsControl.SetLayout();
            angleBoltsControl.SetLayout();
            seatBoltsControl.SetLayout();
            // All twelve controls are hidden once their SetLayout calls have run.
            SelectElementControl.Visible = false;
            profilesControl.Visible = false;
            anglesControl.Visible = false;
            plateControl.Visible = false;
            stiffenersControl.Visible = false;
            weldsControl.Visible = false;
            seatWeldsControl.Visible = false;
            seatsControl.Visible = false;
            angleBoltsControl.Visible = false;
            plateBoltsControl.Visible = false;
            stiffBoltsControl.Visible = false;
            seatBoltsControl.Visible = false;
			UI.HideCommand("ToolStripSeparatorBPrint");
			UI.HideCommand("ToolStripMenuItemPrint");
			// The options are assigned before the lowest bit is ORed in. Swapping the two
			// statements would overwrite that bit.
			Layout.ConstOptions = 14336L;
			Layout.ConstOptions |= 1L;
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.selection.ToString(), "", Texts.SelectionLayout(), 2L, SelectElementControl, null, 0));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.profiles.ToString(), "", Texts.ProfilesLayout(), 2L, profilesControl, null, 1));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.angles.ToString(), "", Texts.AnglesLayout(), 2L, anglesControl, null, 2));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.plate.ToString(), "", Texts.PlateLayout(), 2L, plateControl, null, 3));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.seats.ToString(), "", Texts.SeatsLayout(), 2L, seatsControl, null, 4));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.stiffeners.ToString(), "", Texts.StiffenersLayout(), 2L, stiffenersControl, null, 5));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.welds.ToString(), "", Texts.WeldsLayout(), 2L, weldsControl, null, 6));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.sb_welds.ToString(), "", Texts.SeatWeldsLayout(), 2L, seatWeldsControl, null, 7));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.plate_bolts.ToString(), "", Texts.PlateBoltsLayout(), 2L, plateBoltsControl, null, 8));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.angle_bolts.ToString(), "", Texts.AngleBoltsLayout(), 2L, angleBoltsControl, null, 9));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.stiff_bolts.ToString(), "", Texts.StiffenerBoltsLayout(), 2L, stiffBoltsControl, null, 10));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Data.LNames.seat_bolts.ToString(), "", Texts.SeatBoltsLayout(), 2L, seatBoltsControl, null, 11));
            // Code-specific layout handling runs before visibility is set. SetVisibleLayouts needs
            // every page registered above, because it looks each one up by name.
            this.UpdateLayoutsForCode();
            this.SetVisibleLayouts();
        }
		/// <summary>
		/// Refills all dialogs and opens on the selection page. For the steel connections product
		/// it also moves the form to the location Robot reports, which needs mainForm to exist.
		/// </summary>
		public override void OnSetDialogs()
		{
			base.OnSetDialogs();
            this.SetAllDialogs();
			Layout.SelectLayout(Data.LNames.selection.ToString());
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
				this.PositionFormDialog();
			}
		}
        /// <summary>
        /// Each group control's SetData is called in turn. For the steel connections product, the
        /// code-specific data step and model.LoadData follow, so the model loads only after every
        /// control has been processed.
        /// </summary>
        public override void OnSetData()
        {
			base.OnSetData();
			this.SelectElementControl.SetData();
            this.profilesControl.SetData();
            this.anglesControl.SetData();
            this.plateControl.SetData();
            this.stiffenersControl.SetData();
            this.weldsControl.SetData();
            this.seatWeldsControl.SetData();
            this.seatsControl.SetData();
            this.angleBoltsControl.SetData();
            this.plateBoltsControl.SetData();
            this.stiffBoltsControl.SetData();
            this.seatBoltsControl.SetData();
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
				this.UpdateDataForCode();
				this.model.LoadData();
			}
		}

        /// <summary>
        /// The run goes ahead only when RunQuestion, asked with the run caption and text, returns
        /// true.
        /// </summary>
        public override bool OnCanRun()
        {
            return RunQuestion(Texts.RunQuestionCaption(), Texts.RunQuestionText());
        }
        /// <summary>
        /// Saves the joint only for the steel connections product, and only when model exists, with
        /// savingJoint raised for the duration of SaveJoint. The right-to-left copy then runs for
        /// every product.
        /// </summary>
        public override void OnRun()
        {
            base.OnRun();
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections && model != null)
			{
				this.savingJoint = true;
				this.model.SaveJoint();
				this.savingJoint = false;
			}
            CopyRightToLeft(GetJointData().Selection.symmetrical);
        }
        public override void OnShowResults()
        {
            base.OnShowResults();
        }
        /// <summary>
        /// A close of type OK, or the enum's default value, is allowed at once without asking the
        /// base class. All other close types are left to the base.
        /// </summary>
        public override bool OnCanClose(REXCanCloseType closeType)
        {
            if (REXCanCloseType.OK == closeType || closeType == default(REXCanCloseType))
            {
                return true;
            }

            return base.OnCanClose(closeType);
        }
        public override void OnClose()
        {
            base.OnClose();
        }
        public override void OnActivateLayout(REXLayoutItem item, bool activate)
        {
            base.OnActivateLayout(item, activate);
        }

        public override void OnErrorSelected(REXErrorsEventArgs args)
        {
            base.OnErrorSelected(args);
        }

        /// <summary>
        /// Two framework keys map to dedicated text methods. Any other key is looked up in the
        /// Texts resources, where ResourceManager.GetString returns null for a key that is not
        /// found.
        /// </summary>
        public override string OnGetText(string key)
        {
			if (key == "REX_ModuleDescription")
            {
                return Texts.ModuleDescription();  
            }

            if (key == "REX_VersionInfo")
            {
                return Texts.VersionInfo();
            }
            
            return Texts.ResourceManager.GetString(key);
        }

        public override bool Create()
        {
            return base.Create();
        }

        public override void Setup()
        {
            base.Setup();
        }

        /// <summary>
        /// Handles two kinds of command. An Open that asks for the user interface is answered here
        /// and returns without reaching base.Command. A CSC notification, named by a string such as
        /// RASS:Refresh, updates the model and dialogs and then falls through to base.Command,
        /// except for a change to an unlisted code, which returns false.
        /// </summary>
        public override object Command(ref REXCommand command)
        {
            object result;

			// CommandObject must be exactly of type string before it is compared with
			// UserInterface.
			if (command.Command == REXCommandType.Open && command.CommandObject.GetType().Equals(typeof(string)) && (string)command.CommandObject == "UserInterface")
			{
				// Frame design hosts show the UI only in the two SOLRADEX run contexts, and steel
				// connection hosts only when RunContext is empty. Any other product gets null.
				// Example: a steel connections host with RunContext SOLRADEXCreate gets false.
				if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_FrameDesign)
				{
					if (this.ExtensionContext.Control.RunContext == "SOLRADEXCreate" || this.ExtensionContext.Control.RunContext == "SOLRADEXModify")
					{
						result = true;
					}
					else
                    {
						result = false;
					}
				}
                else if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
                {
                    if (this.ExtensionContext.Control.RunContext == "")
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
                else
                {
                    result = null;
                }
                return result;
			}
            else
            {
                // CommandObject is cast to string for each comparison. A string that matches none
                // of the branches does nothing here and goes on to base.Command.
                if (command.Command == REXCommandType.CSC)
                {
                    // A refresh that arrives while OnRun is saving matches neither this branch nor
                    // any later one, so it is ignored. Otherwise the joint is reinitialised, the
                    // image list reset, all dialogs refilled and the form repositioned.
                    if (!this.savingJoint && (string)command.CommandObject == "RASS:Refresh")
                    {
                        this.model.InitializeJoint();
						this.mainControl.SetImageList();
						this.SetAllDialogs();
						this.PositionFormDialog();
                    }
                    else if ((string)command.CommandObject == "RASS:UpdateParams")
					{
						// A parameter update reinitialises the joint and refills the dialogs but,
						// unlike a refresh, leaves the image list and the form position alone.
						this.model.InitializeJoint();
						this.SetAllDialogs();
					}
					else if ((string)command.CommandObject == "RASS:CodeChanged")
					{
						// Reinitialisation runs first, and the code number is read from the model
						// only afterwards.
						this.model.InitializeJoint();
                        // The dialogs are rebuilt only for the codes listed here; a change to any
                        // other code returns false without rebuilding the dialogs.
                        switch (model.GetCodeNumber())
                        {
                            case Data.JointCodeNumber.PN03200:
                            case Data.JointCodeNumber.EURO:
                            case Data.JointCodeNumber.CM66:
                            case Data.JointCodeNumber.EURO2004:
                            case Data.JointCodeNumber.EURO2004_POL:
                            case Data.JointCodeNumber.EURO2004_ESP:
                            case Data.JointCodeNumber.EURO2004_FRA:
                                // For a listed code, the dialogs are refilled and the title
                                // rebuilt with the model's code name, before the code-specific
                                // data and layout steps.
                                this.SetAllDialogs();
                                this.UpdateDialogsForCode();
                                this.UpdateFormTitle();
                                this.UpdateDataForCode();
                                this.UpdateLayoutsForCode();
                                break;
                            default:
                                return false;
                        }

					}
					else if ((string)command.CommandObject == "RASS:MaterialsChanged")
					{
						// A materials change only refills the dialogs; it does not reinitialise
						// the joint.
						this.SetAllDialogs();
					}
					else if ((string)command.CommandObject == "RASS:UnitsChanged")
					{
						// A units change goes through OnPreferencesChanged, which wraps the base
						// handling in the DFM calls.
						this.OnPreferencesChanged();
					}
					else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
					{
						// Only the list of unnamed joints in the selection control is updated,
						// which needs SelectElementControl to exist.
						this.SelectElementControl.m_UsrCtrlRobotJointNoName.UpdateJointsNoName();
					}
                }
            }
            return base.Command(ref command);
        }

        public override object Event(ref REXEvent rexEvent)
        {
            return base.Event(ref rexEvent);
        }
		
        /// <summary>
        /// Creates the control on the first call and returns that same instance afterwards.
        /// GetControl delegates here, so both give the same object.
        /// </summary>
        public MainControl GetMainControl()
        {
            if (this.mainControl == null)
            {
				this.mainControl = new MainControl(this);
            }

            return this.mainControl;
        }

		/// <summary>
		/// Same lazy pattern as GetMainControl. The form must exist before UpdateFormTitle or
		/// PositionFormDialog run.
		/// </summary>
		public override REXExtensionForm GetForm()
		{
			if (this.mainForm == null)
			{
				this.mainForm = new MainForm(this);
			}
			return this.mainForm;
		}
        public override REXExtensionControl GetControl()
        {
            return this.GetMainControl();
        }
        #endregion

        #region Data

		/// <summary>
		/// DFM.BeforeParamsChange and DFM.AfterParamsChange wrap the base call, so the base
		/// preference handling runs between them.
		/// </summary>
		public override void OnPreferencesChanged()
        {
            DFM.BeforeParamsChange();
			base.OnPreferencesChanged();
            DFM.AfterParamsChange();
        }
		
		public Data GetJointData()
		{
			return data;
		}
		
		/// <summary>
		/// Typed access to the same results object that GetResults returns as REXResults.
		/// </summary>
		public ConnectionResults GetResults2()
		{
			return results;
		}
		
		public override REXResults GetResults()
		{
			return results;
		}

		public override REXData GetData()
		{
			return this.data;
		}
		
		/// <summary>
		/// Every message is added to the system error list under one fixed key. An Error-level
		/// message is also shown at once in a modal OK box parented to the extension window, and
		/// the control's ShowErrorsDialog is then set to false. Any other level is only added to
		/// the list.
		/// </summary>
		public void ShowError(string message, REXErrorLevel level)
		{
			this.System.SystemBase.Errors.AddError("MyError", message, null, level);
			if (level == REXErrorLevel.Error)
			{
				MessageBox.Show(this.ThisApplication.GetExtension().GetWindowForParent(), message, Texts.ModuleDescription(), MessageBoxButtons.OK);
				this.ExtensionContext.Control.ShowErrorsDialog = false;
			}
		}

        #endregion Data

		#region Dialogs
        private void SetAllDialogs()
        {
			settingDialogs = true;
			SelectElementControl.SetDialog();
			profilesControl.SetDialog(GetModel().GetConnectionInfo(), GetModel().GetGirderProfile(), ((IRJointBeamGirderBeam)((IRJointBeamGirder)GetModel().GetGirder()).BeamRight).Profile, ((IRJointBeamGirderBeam)((IRJointBeamGirder)GetModel().GetGirder()).BeamLeft).Profile);
			anglesControl.SetDialog();
			plateControl.SetDialog();
			stiffenersControl.SetDialog();
            seatsControl.SetDialog();
            weldsControl.SetDialog();
			seatWeldsControl.SetDialog();
			stiffBoltsControl.SetDialog();
			plateBoltsControl.SetDialog();
			angleBoltsControl.SetDialog();
			seatBoltsControl.SetDialog();
			UpdateFormTitle();
			settingDialogs = false;
		}

        private void UpdateDialogsForCode()
        {
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
                switch (model.GetCodeNumber())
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
					    break;
				}
			}
		}

        private void UpdateLayoutsForCode()
        {
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
                switch (model.GetCodeNumber())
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
					    break;
				}
			}
		}
		
        /// <summary>
        /// Builds the title from the beam type and the code name. Example: beamType 0 gives the
        /// girder-web title, then " - ", then the model's code name; any other beamType uses the
        /// girder-flange title instead. Needs mainForm created by GetForm and model set.
        /// </summary>
        private void UpdateFormTitle()
        {
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
				if (this.data.Selection.beamType == 0)
				{
                    mainForm.Text = Texts.GirderWebTitle();
				}
				else
				{
					mainForm.Text = Texts.GirderFlangeTitle();
				}
				mainForm.Text += " - ";
				mainForm.Text += model.GetCodeName();
			}
		}
		
        private void UpdateDataForCode()
        {
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
                switch (this.model.GetCodeNumber())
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
					    break;
				}
			}
		}
		
		/// <summary>
		/// RobotLayout.DialogLocation writes a location into data.Global.Location by reference, and
		/// the form is then moved to that point, so the stored location and the form position
		/// match.
		/// </summary>
		public void PositionFormDialog()
		{
			RobotLayout.DialogLocation(this.model.Application, ref this.data.Global.Location, false);
			this.mainForm.Location = new Point(this.data.Global.Location.X, this.data.Global.Location.Y);
		}
		
		/// <summary>
		/// Checks resource ids before they reach a control. When check is true, each id, repeats
		/// included, is looked up with Resources.ResourceManager.GetObject. The first id with no
		/// resource throws, which stops OnCreateDialogs before any later control is built. With
		/// check false, nothing is looked up.
		/// </summary>
		private static void CheckBitmaps(string[] ids, bool check)
		{
			if (!check)
			{
				return;
			}
			short count = 0;
			object bitmap;
			foreach (string key in ids)
			{
				bitmap = Resources.ResourceManager.GetObject(key);
				if (bitmap == null)
				{
					throw new Exception("Non existing bitmap id!");
				}
				count += 1;
			}
		}

        /// <summary>
        /// Builds every dialog control from lists of resource ids, checking each list with
        /// CheckBitmaps first. mainControl must already exist for SetImageList. Angle and plate
        /// controls take web or flange lists depending on Selection.beamType, so the beam type has
        /// to be known before this runs.
        /// </summary>
        public override void OnCreateDialogs()
        {
            base.OnCreateDialogs();
			this.mainControl.SetImageList();

            // Checking is on for every list in this method.
            bool checkBitmaps = true;
            // Repeated ids are allowed in these lists; the check looks each one up again.
            string[] comboIds = new string[]
			{
				"Geom_Combo_to_angles",
				"Geom_Combo_to_angles",
				"Geom_Combo_to_stiff_short",
				"Geom_Combo_to_stiff_long",
				"Geom_Combo_to_seats",
				"Geom_Combo_to_seats_angles",
				"Geom_Combo_to_plates",
				"Geom_Combo_to_L_angles_R_angles",
				"Geom_Combo_to_L_stiff_short_R_stiff_short",
				"Geom_Combo_to_L_stiff_short_R_stiff_long",
				"Geom_Combo_to_L_stiff_long_R_stiff_short",
				"Geom_Combo_to_L_stiff_long_R_stiff_long",
				"Geom_Combo_to_L_seats_R_seats",
				"Geom_Combo_to_L_seats_R_seats_angles",
				"Geom_Combo_to_L_seats_angles_R_seats",
				"Geom_Combo_to_L_seats_angles_R_seats_angles",
				"Geom_Combo_to_plates",
				"Geom_Combo_to_seats_plates",
				"Geom_Combo_to_L_plates_R_plates",
				"Geom_Combo_to_L_seats_plates_R_seats_plates",
				"Geom_Combo_to_L_seats_plates_R_seats",
				"Geom_Combo_to_L_seats_R_seats_plates"
			};
            CheckBitmaps(comboIds, checkBitmaps);
			string[] bitmapIds = new string[]
			{
				"Geom_BMP_to_angles",
				"Geom_BMP_Flange_to_angles",
				"Geom_BMP_to_stiff_short",
				"Geom_BMP_to_stiff_long",
				"Geom_BMP_to_seats",
				"Geom_BMP_to_seats_angles",
				"Geom_BMP_Flange_to_plates",
				"Geom_BMP_to_L_angles_R_angles",
				"Geom_BMP_to_L_stiff_short_R_stiff_short",
				"Geom_BMP_to_L_stiff_short_R_stiff_long",
				"Geom_BMP_to_L_stiff_long_R_stiff_short",
				"Geom_BMP_to_L_stiff_long_R_stiff_long",
				"Geom_BMP_to_L_seats_R_seats",
				"Geom_BMP_to_L_seats_R_seats_angles",
				"Geom_BMP_to_L_seats_angles_R_seats",
				"Geom_BMP_to_L_seats_angles_R_seats_angles",
				"Geom_BMP_to_plates",
				"Geom_BMP_to_seats_plates",
				"Geom_BMP_to_L_plates_R_plates",
				"Geom_BMP_to_L_seats_plates_R_seats_plates",
				"Geom_BMP_to_L_seats_plates_R_seats",
				"Geom_BMP_to_L_seats_R_seats_plates"
			};
            CheckBitmaps(bitmapIds, checkBitmaps);
            // The selection control receives these two arrays. Reassigning comboIds and bitmapIds
            // further down binds the locals to new arrays and does not change the ones passed
            // here.
            this.SelectElementControl = new UsrCtrlSelectElement(this, bitmapIds, comboIds);
			string[] profileBitmaps = new string[]
			{
				"Girder_Web_Profiles_BeamLeft",
				"Girder_Web_Profiles_BeamRight",
				"Girder_Flange_BeamRight",
				"Girder_Web_Profiles_BeamLeft",
				"Girder_Web_Profiles_BeamRight",
				"Girder_Flange_BeamRight_CM66"
			};
            CheckBitmaps(profileBitmaps, checkBitmaps);
            // Built before the angle and plate controls, whose SetProperties calls below read its
            // section buttons.
            this.profilesControl = new UsrCtrlProfiles();
            this.profilesControl.Initialize(this, this.GetJointData(), profileBitmaps, Resources.ResourceManager, Texts.LeftBeamCaption());
			string[] webAngleLeftBitmaps = new string[]
			{
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Welded_BeamLeft",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Welded_BeamLeft",
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Bolted_BeamLeft",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Bolted_BeamLeft",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Welded_BeamLeft",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Welded_BeamLeft",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Bolted_BeamLeft",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Bolted_BeamLeft"
			};
            CheckBitmaps(webAngleLeftBitmaps, checkBitmaps);
			string[] webAngleLeftCombos = new string[]
			{
				"Angle_girder_Bolts",
				"Angle_girder_Welds",
				"Angle_beam_left_Bolts",
				"Angle_beam_left_Welds",
				"combo_angle_pos_long_arm_beam_left",
				"combo_angle_pos_short_arm_beam_left",
				"Combo_Angle_Long",
				"Combo_Angle_Short"
			};
            CheckBitmaps(webAngleLeftCombos, checkBitmaps);
			string[] webAngleRightBitmaps = new string[]
			{
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Welded_BeamRight",
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Welded_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight"
			};
            CheckBitmaps(webAngleRightBitmaps, checkBitmaps);
			string[] webAngleMainBitmaps = new string[]
			{
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Welded_BeamRight",
				"Girder_Web_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Welded_Angles_LongBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Welded_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Web_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight"
			};
            CheckBitmaps(webAngleMainBitmaps, checkBitmaps);
			string[] webAngleRightCombos = new string[]
			{
				"Angle_girder_Bolts",
				"Angle_girder_Welds",
				"Angle_beam_right_Bolts",
				"Angle_beam_right_Welds",
				"combo_angle_pos_long_arm_beam_right",
				"combo_angle_pos_short_arm_beam_right",
				"Combo_Angle_Long",
				"Combo_Angle_Short"
			};
            CheckBitmaps(webAngleRightCombos, checkBitmaps);
			string[] flangeAngleBitmaps = new string[]
			{
				"Girder_Flange_Girder_Welded_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_LongBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_LongBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_LongBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight"
			};
            CheckBitmaps(flangeAngleBitmaps, checkBitmaps);
			string[] flangeAngleMainBitmaps = new string[]
			{
				"Girder_Flange_Girder_Welded_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_LongBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Welded_Angles_LongBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_LongBeam_Welded_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight",
				"Girder_Flange_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight"
			};
            CheckBitmaps(flangeAngleMainBitmaps, checkBitmaps);
			string[] flangeAngleCombos = new string[]
			{
				"combo_flange_angle_girder_bolts",
				"combo_flange_angle_girder_welds",
				"combo_flange_girder_angle_bolts_beam",
				"combo_flange_girder_angle_welds_beam",
				"combo_flange_angle_pos_long_arm_beam",
				"combo_flange_angle_pos_short_arm_beam",
				"Combo_Angle_Long",
				"Combo_Angle_Short"
			};
            CheckBitmaps(flangeAngleCombos, checkBitmaps);
            // beamType 0 selects the web lists, with separate left, right and main images. Any
            // other value uses the flange image and combo lists for both sides.
            if (this.GetJointData().Selection.beamType == 0)
            {
                this.anglesControl = new UsrCtrlAngles(this, webAngleLeftBitmaps, webAngleRightBitmaps, webAngleMainBitmaps, webAngleLeftCombos, webAngleRightCombos, this.GetJointData(), Data.DialogType.angle, Resources.ResourceManager, Texts.DefaultCaption());
            }
            else
            {
                this.anglesControl = new UsrCtrlAngles(this, flangeAngleBitmaps, flangeAngleBitmaps, flangeAngleMainBitmaps, flangeAngleCombos, flangeAngleCombos, this.GetJointData(), Data.DialogType.angle, Resources.ResourceManager, Texts.DefaultCaption());
            }
			// The right and left angle dialogs are linked to the matching section buttons of
			// profilesControl.
			UsrCtrlAngle rightAngleControl = (UsrCtrlAngle)this.anglesControl.rightControl;
            rightAngleControl.SetProperties(this.profilesControl.RightSectionButton);
			UsrCtrlAngle leftAngleControl = (UsrCtrlAngle)this.anglesControl.leftControl;
            leftAngleControl.SetProperties(this.profilesControl.LeftSectionButton);
			// The NULL entries are ordinary resource ids here. They must exist as resources, or
			// CheckBitmaps throws.
			string[] webPlateLeftBitmaps = new string[]
			{
				"Girder_Web_Plate_BoltedBeamLeft",
				"Girder_Web_Plate_WeldedBeamLeft",
				"Girder_Web_Plates_BoltedBeamLeft",
				"Girder_Web_Plates_WeldedBeamLeft",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(webPlateLeftBitmaps, checkBitmaps);
			string[] webPlateLeftCombos = new string[]
			{
				"combo_web_girder_plate_bolts_beam_left",
				"combo_web_girder_plate_welds_beam_left",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(webPlateLeftCombos, checkBitmaps);
			string[] webPlateRightBitmaps = new string[]
			{
				"Girder_Web_Plate_BoltedBeamRight",
				"Girder_Web_Plate_WeldedBeamRight",
				"Girder_Web_Plates_BoltedBeamRight",
				"Girder_Web_Plates_WeldedBeamRight",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(webPlateRightBitmaps, checkBitmaps);
			string[] webPlateRightCombos = new string[]
			{
				"combo_web_girder_plate_bolts_beam_right",
				"combo_web_girder_plate_welds_beam_right",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(webPlateRightCombos, checkBitmaps);
			string[] flangePlateBitmaps = new string[]
			{
				"Girder_Flange_Plate_BoltedBeamRight",
				"Girder_Flange_Plate_WeldedBeamRight",
				"Girder_Flange_Plates_BoltedBeamRight",
				"Girder_Flange_Plates_WeldedBeamRight"
			};
            CheckBitmaps(flangePlateBitmaps, checkBitmaps);
			string[] flangePlateCombos = new string[]
			{
				"combo_web_girder_plate_bolts_beam_right",
				"combo_web_girder_plate_welds_beam_right"
			};
            CheckBitmaps(flangePlateCombos, checkBitmaps);
            // Plate controls follow the same beamType rule as angles, with one flange list shared
            // by both sides.
            if (this.GetJointData().Selection.beamType == 0)
            {
                this.plateControl = new UsrCtrlAngles(this, webPlateLeftBitmaps, webPlateRightBitmaps, webPlateLeftCombos, webPlateRightCombos, this.GetJointData(), Data.DialogType.plate, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
            }
            else
            {
                this.plateControl = new UsrCtrlAngles(this, flangePlateBitmaps, flangePlateBitmaps, flangePlateCombos, flangePlateCombos, this.GetJointData(), Data.DialogType.plate, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
            }
			UsrCtrlPlate rightPlateControl = (UsrCtrlPlate)this.plateControl.rightControl;
            rightPlateControl.SetProperties(this.profilesControl.RightSectionButton);
			UsrCtrlPlate leftPlateControl = (UsrCtrlPlate)this.plateControl.leftControl;
            leftPlateControl.SetProperties(this.profilesControl.LeftSectionButton);
			string[] stiffLeftCombos = new string[]
			{
				"combo_stiff_short_bolts",
				"combo_stiff_short_weld",
				"combo_stiff_long_bolts",
				"combo_stiff_long_weld"
			};
            CheckBitmaps(stiffLeftCombos, checkBitmaps);
			string[] stiffRightCombos = new string[]
			{
				"combo_stiff_short_bolts",
				"combo_stiff_short_weld",
				"combo_stiff_long_bolts",
				"combo_stiff_long_weld"
			};
            CheckBitmaps(stiffRightCombos, checkBitmaps);
			string[] stiffLeftBitmaps = new string[]
			{
				"GirderWeb_StiffShort_BoltedBeamLeft",
				"GirderWeb_StiffShort_WeldedBeamLeft",
				"GirderWeb_StiffLong_BoltedBeamLeft",
				"GirderWeb_StiffLong_WeldedBeamLeft"
			};
            CheckBitmaps(stiffLeftBitmaps, checkBitmaps);
			string[] stiffRightBitmaps = new string[]
			{
				"GirderWeb_StiffShort_BoltedBeamRight",
				"GirderWeb_StiffShort_WeldedBeamRight",
				"GirderWeb_StiffLong_BoltedBeamRight",
				"GirderWeb_StiffLong_WeldedBeamRight"
			};
            CheckBitmaps(stiffRightBitmaps, checkBitmaps);
			// Stiffeners use a single set of lists for both beam types.
			this.stiffenersControl = new UsrCtrlAngles(this, stiffLeftBitmaps, stiffRightBitmaps, stiffLeftCombos, stiffRightCombos, this.GetJointData(), Data.DialogType.stiffener, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			// The sixteen seat images cover each mix of bolted or welded main and beam connections
			// for the upper and lower seat, with one list per side.
			string[] seatsLeftBitmaps = new string[]
			{
				"SeatsLeft_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam",
				"SeatsLeft_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam",
				"SeatsLeft_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam",
				"SeatsLeft_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam",
				"SeatsLeft_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam",
				"SeatsLeft_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam",
				"SeatsLeft_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam",
				"SeatsLeft_Up_bolted_main_welded_beam_Down_welded_main_welded_beam",
				"SeatsLeft_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam",
				"SeatsLeft_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam",
				"SeatsLeft_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam",
				"SeatsLeft_Up_welded_main_bolted_beam_Down_welded_main_welded_beam",
				"SeatsLeft_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam",
				"SeatsLeft_Up_welded_main_welded_beam_Down_bolted_main_welded_beam",
				"SeatsLeft_Up_welded_main_welded_beam_Down_welded_main_bolted_beam",
				"SeatsLeft_Up_welded_main_welded_beam_Down_welded_main_welded_beam"
			};
            CheckBitmaps(seatsLeftBitmaps, checkBitmaps);
			string[] seatsRightBitmaps = new string[]
			{
				"SeatsRight_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam",
				"SeatsRight_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam",
				"SeatsRight_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam",
				"SeatsRight_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam",
				"SeatsRight_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam",
				"SeatsRight_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam",
				"SeatsRight_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam",
				"SeatsRight_Up_bolted_main_welded_beam_Down_welded_main_welded_beam",
				"SeatsRight_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam",
				"SeatsRight_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam",
				"SeatsRight_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam",
				"SeatsRight_Up_welded_main_bolted_beam_Down_welded_main_welded_beam",
				"SeatsRight_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam",
				"SeatsRight_Up_welded_main_welded_beam_Down_bolted_main_welded_beam",
				"SeatsRight_Up_welded_main_welded_beam_Down_welded_main_bolted_beam",
				"SeatsRight_Up_welded_main_welded_beam_Down_welded_main_welded_beam"
			};
            CheckBitmaps(seatsRightBitmaps, checkBitmaps);
			string[] seatsCombos = new string[]
			{
				"combo_girder_web_bolts_table_up",
				"combo_girder_web_welds_table_up",
				"combo_bolts_table_beam_right",
				"combo_welds_table_beam_right",
				"combo_girder_web_table_up_pos_long_beam_right",
				"combo_girder_web_table_up_pos_short_beam_right"
			};
            CheckBitmaps(seatsCombos, checkBitmaps);
			// Seats pass their combo list once, and null in place of the right combos.
			this.seatsControl = new UsrCtrlAngles(this, seatsLeftBitmaps, seatsRightBitmaps, seatsCombos, null, this.GetJointData(), Data.DialogType.seat, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			// The angle bolt list holds web, flange and CM66 images together in one array.
			string[] angleBoltsBitmaps = new string[]
			{
				"Girder_Web_Bolts_Angle_BeamLeft",
				"Girder_Web_Bolts_Main_Angle",
				"Girder_Web_Bolts_Angle_BeamRight",
				"Girder_Flange_Bolts_Main_Angle",
				"Girder_Flange_Bolts_Angle_BeamRight",
				"Girder_Web_Bolts_Main_Angle_Short_CM66",
				"Girder_Web_Bolts_Main_Angle_Long_CM66",
				"Girder_Web_Bolts_Angle_Short_Beam_CM66",
				"Girder_Web_Bolts_Angle_Long_Beam_CM66",
				"Girder_Flange_Bolts_Main_Angle_Short_CM66",
				"Girder_Flange_Bolts_Main_Angle_Long_CM66",
				"Girder_Flange_Bolts_Angle_Short_Beam_CM66",
				"Girder_Flange_Bolts_Angle_Long_Beam_CM66"
			};
            CheckBitmaps(angleBoltsBitmaps, checkBitmaps);
			// Each bolt group passes one image list and null for the remaining three lists.
			this.angleBoltsControl = new UsrCtrlAngles(this, angleBoltsBitmaps, null, null, null, this.GetJointData(), Data.DialogType.angle_bolts, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			string[] plateBoltsBitmaps = new string[]
			{
				"Girder_Web_Bolts_Plate_BeamLeft",
				"Girder_Flange_Bolts_Angle_BeamRight",
				"Girder_Web_Bolts_Plate_BeamRight",
				"Girder_Flange_Bolts_Angle_BeamRight",
				"Girder_Flange_Bolts_Angle_BeamRight"
			};
            CheckBitmaps(plateBoltsBitmaps, checkBitmaps);
			this.plateBoltsControl = new UsrCtrlAngles(this, plateBoltsBitmaps, null, null, null, this.GetJointData(), Data.DialogType.plate_bolts, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			string[] stiffBoltsBitmaps = new string[]
			{
				"Girder_Web_Bolts_StiffShort_BeamLeft",
				"Girder_Web_Bolts_StiffLong_BeamLeft",
				"Girder_Web_Bolts_StiffShort_BeamRight",
				"Girder_Web_Bolts_StiffLong_BeamRight"
			};
            CheckBitmaps(stiffBoltsBitmaps, checkBitmaps);
			this.stiffBoltsControl = new UsrCtrlAngles(this, stiffBoltsBitmaps, null, null, null, this.GetJointData(), Data.DialogType.stiff_bolts, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			string[] seatBoltsBitmaps = new string[]
			{
				"Bolts_Seat_BeamLeft",
				"Bolts_Main_SeatL",
				"Bolts_Seat_BeamRight",
				"Bolts_Seat_BeamRight",
				"Bolts_Seat_BeamRight"
			};
            CheckBitmaps(seatBoltsBitmaps, checkBitmaps);
            this.seatBoltsControl = new UsrCtrlAngles(this, seatBoltsBitmaps, null, null, null, this.GetJointData(), Data.DialogType.seat_bolts, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			// comboIds and bitmapIds are reused for the weld lists. They now hold the left-side
			// and right-side weld ids, which the welds control receives in that order.
			comboIds = new string[]
			{
				"Girder_Web_Welds_Butt_Plate_BeamLeft_Bolted",
				"Girder_Web_Welds_Butt_Plate_BeamLeft",
				"Girder_Web_Welds_Fillet_Plate_BeamLeft_Bolted",
				"Girder_Web_Welds_Fillet_Plate_BeamLeft",
				"Girder_Web_Welds_Angle_BeamLeft_Bolted",
				"Girder_Web_Welds_Bolted_Angle_BeamLeft",
				"Girder_Web_Welds_Angle_BeamLeft",
				"Girder_Web_Welds_StiffShort_BeamLeft",
				"Girder_Web_Welds_StiffLong_BeamLeft"
			};
            CheckBitmaps(comboIds, checkBitmaps);
			bitmapIds = new string[]
			{
				"Girder_Web_Welds_Butt_Plate_BeamRight_Bolted",
				"Girder_Web_Welds_Butt_Plate_BeamRight",
				"Girder_Web_Welds_Fillet_Plate_BeamRight_Bolted",
				"Girder_Web_Welds_Fillet_Plate_BeamRight",
				"Girder_Web_Welds_Angle_BeamRight_Bolted",
				"Girder_Web_Welds_Bolted_Angle_BeamRight",
				"Girder_Web_Welds_Angle_BeamRight",
				"Girder_Web_Welds_StiffShort_BeamRight",
				"Girder_Web_Welds_StiffLong_BeamRight"
			};
            CheckBitmaps(bitmapIds, checkBitmaps);
			// The welds control is the only one built with the left and right beam captions.
			this.weldsControl = new UsrCtrlAngles(this, comboIds, bitmapIds, null, null, this.GetJointData(), Data.DialogType.weld, Resources.ResourceManager, Texts.LeftBeamCaption(), Texts.RightBeamCaption());
			// The seat-bracket weld lists each have one id followed by NULL entries, nine in all
			// like the weld lists, and CheckBitmaps looks up every one of them.
			comboIds = new string[]
			{
				"Girder_Web_Welds_Seats_BeamLeft",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(comboIds, checkBitmaps);
			bitmapIds = new string[]
			{
				"Girder_Web_Welds_Seats_BeamRight",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL",
				"NULL"
			};
            CheckBitmaps(bitmapIds, checkBitmaps);
			this.seatWeldsControl = new UsrCtrlAngles(this, comboIds, bitmapIds, null, null, this.GetJointData(), Data.DialogType.sb_weld, Resources.ResourceManager, Texts.DefaultCaption(), Texts.DefaultCaption());
			// Code-specific dialog handling runs last, after every control has been built.
			if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.REXRobot_SteelConnections)
			{
				this.UpdateDialogsForCode();
			}
		}

		#endregion Dialogs
    }
}
