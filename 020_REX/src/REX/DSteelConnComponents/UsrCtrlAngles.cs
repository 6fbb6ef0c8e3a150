using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using PD1 = REX.DSteelConnBeamData;
using REX.DSteelConnBeamData;
using System.Drawing;
using REX.Common;
using REX.DSteelConnComponents;
using System.Resources;

namespace REX.DSteelConnComponents
{
    /// <summary>
    /// Implements RassExtensionDialInterface so the parent dialog can drive it through SetLayout,
    /// SetDialog, SetData and IsVisible, the same calls this class forwards to each of its panels.
    /// </summary>
    public class UsrCtrlAngles : Common.REXExtensionControl, Common.Robot.Tools.RassExtensionDialInterface
    {
        //*****************************************************************************
        #region Initial

        private PD1.Data data;
        private PD1.Data.DialogType type;

        // components
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// One picture box is handed to every panel, so all panels draw their preview into the same
        /// image area.
        /// </summary>
        private REXPictureBox pictureBox;
        /// <summary>
        /// The left, right and main pages receive the matching panel in SetLayout2 or SetLayout3.
        /// MainTabPage gets a panel only for angle_bolts and seat_bolts.
        /// </summary>
        private TabPage LeftTabPage;
        private TabPage RightTabPage;
        private TabPage MainTabPage;

        //*****************************************************************************
        // Fields

        public REXExtensionControl leftControl;
        /// <summary>
        /// The right panel is also the one reparented straight onto this control when the tab
        /// control is hidden.
        /// </summary>
        public REXExtensionControl rightControl;
        /// <summary>
        /// Stays null unless the type builds three panels. HasMainControl tests this to decide
        /// whether the tab control can be hidden.
        /// </summary>
        public REXExtensionControl mainControl;

        // savers
        private List<REXExtensionControl> controls;
        /// <summary>
        /// Kept parallel to controls by index: controls[i] sits on pages[i] after a layout call.
        /// Later it is rebuilt to hold only the visible pages.
        /// </summary>
        private List<TabPage> pages;

        private TabControl MainTabControl;
        /// <summary>
        /// Saved when the control is hidden and reapplied on the next visibility change, so the
        /// user comes back to the tab they left.
        /// </summary>
        private int selectedTabIndex;
        /// <summary>
        /// True only while SetDialog refreshes the panels. It makes Angles_Visible_Changed return
        /// early, so tabs are not rebuilt during a refresh.
        /// </summary>
        private bool ignoreEvents;
        /// <summary>
        /// Passed to every panel and picture manager for localized text and images.
        /// </summary>
        private ResourceManager resMan;
        //*****************************************************************************
        // Start

        public UsrCtrlAngles(Common.REXExtension Ext, string[] left_list, string[] right_list, string[] right_list_old_code,
                             string[] left_combos, string[] right_combos, PD1.Data data, PD1.Data.DialogType type, 
                             ResourceManager ResourceManager, string mainText)
            : base(Ext)
        {
            // Must run before anything else, because pictureBox and the tab pages it creates are
            // passed to the panels built below.
            InitializeComponent();

            // Creates the controls and pages lists that SetLayout2 writes into. Calling it after
            // construction of the panels would fail on null lists.
            Initialize(data, type, ResourceManager);

            // This overload builds panels only for the angle type. Any other type falls through
            // with no panels and no layout call.
            switch (type)
            {
                case PD1.Data.DialogType.angle:

                    // The angle fields are passed by ref, so each panel reads and writes the field
                    // of the shared data object. this.data is the same object as the data
                    // parameter, set in Initialize.
                    leftControl = new UsrCtrlAngle(ThisExtension, new AngleProviders.JointPictureSelector(pictureBox, left_list, left_list, left_combos, resMan, 
                                                    this.data.Global.code), 
                                 ref data.AngleLeft, ref data, true, mainText);
                    // The right picture selector gets right_list_old_code as its second list,
                    // while the left one reuses left_list for both.
                    rightControl = new UsrCtrlAngle(ThisExtension, new AngleProviders.JointPictureSelector(pictureBox, right_list, right_list_old_code, right_combos, resMan, 
                                                    this.data.Global.code), 
                                 ref data.AngleRight, ref data, false, mainText);
                    // Puts the two angle panels on the left and right pages and records them at
                    // indexes 0 and 1.
                    SetLayout2();
                    break;
            }
        }

        /// <summary>
        /// Builds panels for every type except angle. mainToAngleText is used only by the weld
        /// panels.
        /// </summary>
        public UsrCtrlAngles(Common.REXExtension Ext, string[] left_list, string[] right_list,
                             string[] left_combos, string[] right_combos, PD1.Data data, PD1.Data.DialogType type, 
                             ResourceManager ResourceManager, string mainText, string mainToAngleText)
            : base(Ext)
        {
            InitializeComponent();

            Initialize(data, type, ResourceManager);

            switch (type)
            {
                case PD1.Data.DialogType.plate:

                    // Each plate panel gets its own ConnectionManager over the shared picture box,
                    // built from that side's image list and combo list.
                    leftControl = new UsrCtrlPlate(ThisExtension, new PlateProviders.ConnectionManager(pictureBox, left_list, left_combos, resMan),
                                 ref data.PlateLeft, ref data, true, resMan);
                    rightControl = new UsrCtrlPlate(ThisExtension, new PlateProviders.ConnectionManager(pictureBox, right_list, right_combos, resMan),
                                 ref data.PlateRight, ref data, false, resMan);
                    SetLayout2();
                    break;

                // The seat panels are created empty and configured through SetParameters. Both
                // sides receive left_combos.
                case PD1.Data.DialogType.seat: // = Seats Brackets
                    leftControl = new UsrCtrlSeats();
                    rightControl = new UsrCtrlSeats();

                    ((UsrCtrlSeats)leftControl).SetParameters(ThisExtension, pictureBox,
				                                              left_list, left_combos,
                                                              ref data, true, true, resMan, mainText);

                    ((UsrCtrlSeats)rightControl).SetParameters(ThisExtension, pictureBox,
				                                               right_list, left_combos,
                                                               ref data, false, true, resMan, mainText);
                    SetLayout2();
                    break;

                case PD1.Data.DialogType.weld:
                    // Each weld panel also gets the plate and angle data of its own side along
                    // with that side's weld set.
                    leftControl = new UsrCtrlWelds(ThisExtension, pictureBox, left_list, data.WeldsLeft, ref data, data.PlateLeft, data.AngleLeft, true, resMan, mainText, mainToAngleText);
                    rightControl = new UsrCtrlWelds(ThisExtension, pictureBox, right_list, data.WeldsRight, ref data, data.PlateRight, data.AngleRight, false, resMan, mainText, mainToAngleText);
                    SetLayout2();
                    break;

                case PD1.Data.DialogType.sb_weld:
                    // The seat/bracket weld sets are passed by ref, so the panels write back into
                    // data.SBWeldsLeft and data.SBWeldsRight.
                    leftControl = new UsrCtrlSeatsBracketsWelds(ThisExtension, pictureBox, left_list, ref data, ref data.SBWeldsLeft, true, resMan);
                    rightControl = new UsrCtrlSeatsBracketsWelds(ThisExtension, pictureBox, right_list, ref data, ref data.SBWeldsRight, false, resMan);
                    SetLayout2();
                    break;

                case PD1.Data.DialogType.stiffener:
                    // Both stiffener panels receive left_combos. The side flag, true or false,
                    // tells the panel which side it edits.
                    leftControl = new UsrCtrlStiffener(ThisExtension, pictureBox, left_list, left_combos, data.StiffLeft, data, true, resMan);
                    rightControl = new UsrCtrlStiffener(ThisExtension, pictureBox, right_list, left_combos, data.StiffRight, data, false, resMan);
                    SetLayout2();
                    break;

                case PD1.Data.DialogType.bracket:
                    // prepare image list handlers and pass them to the bracket controls

                    leftControl = new UsrCtrlBrackets(ThisExtension, new BitmapManagerBrackets(pictureBox, left_list, data.BracketLeft, resMan),
                                               left_combos, data.BracketLeft, data, resMan);
                    // The bitmap manager is given the same bracket data as the panel, so the
                    // picture can follow that side's bracket settings.
                    rightControl = new UsrCtrlBrackets(ThisExtension, new BitmapManagerBrackets(pictureBox, right_list, data.BracketRight, resMan),
                                               right_combos, data.BracketRight, data, resMan);
                    SetLayout2();
                    break;

                // Three bolt panels: left, main and right. All three use left_list for images, and
                // the main panel takes its length from the right angle.
                case PD1.Data.DialogType.angle_bolts:
                    leftControl = new UsrCtrlBolts();
                    mainControl = new UsrCtrlBolts();
                    rightControl = new UsrCtrlBolts();

                    ((UsrCtrlBolts)leftControl).SetParameters(ThisExtension, pictureBox,
				                                              left_list, data.AngleBoltsLeft, data,
				                                              data.AngleLeft.length, PD1.Data.DialogType.angle_bolts,
				                                              PD1.Data.Side.left, resMan);
                    ((UsrCtrlBolts)mainControl).SetParameters(ThisExtension, pictureBox,
				                                              left_list, data.AngleBoltsMain, data,
				                                              data.AngleRight.length, PD1.Data.DialogType.angle_bolts,
				                                              PD1.Data.Side.main, resMan);
                    ((UsrCtrlBolts)rightControl).SetParameters(ThisExtension, pictureBox, 
				                                               left_list, data.AngleBoltsRight,
                                                               data, data.AngleRight.length, PD1.Data.DialogType.angle_bolts, 
                                                               PD1.Data.Side.right, resMan);
                    // Three-panel layout: left, main and right pages at indexes 0, 1 and 2.
                    SetLayout3();
                    break;

                // For plate bolts, the panels get the plate height of their side as the length
                // available for bolts.
                case PD1.Data.DialogType.plate_bolts:
                    leftControl = new UsrCtrlBolts();
                    rightControl = new UsrCtrlBolts();

                    ((UsrCtrlBolts)leftControl).SetParameters(ThisExtension, pictureBox,
				                                              left_list, data.PlateBoltsLeft, data,
				                                              data.PlateLeft.height, PD1.Data.DialogType.plate_bolts,
				                                              PD1.Data.Side.left, resMan);
                    ((UsrCtrlBolts)rightControl).SetParameters(ThisExtension, pictureBox,
				                                               left_list, data.PlateBoltsRight,
                                                               data, data.PlateRight.height, PD1.Data.DialogType.plate_bolts, 
                                                               PD1.Data.Side.right, resMan);
                    SetLayout2();
                    break;

                // For stiffener bolts, the panels get the stiffener width of their side.
                case PD1.Data.DialogType.stiff_bolts:
                    leftControl = new UsrCtrlBolts();
                    rightControl = new UsrCtrlBolts();

                    ((UsrCtrlBolts)leftControl).SetParameters(ThisExtension, pictureBox,
				                                              left_list, data.StiffBoltsLeft, data,
				                                              data.StiffLeft.width, PD1.Data.DialogType.stiff_bolts,
				                                              PD1.Data.Side.left, resMan);
                    ((UsrCtrlBolts)rightControl).SetParameters(ThisExtension, pictureBox,
				                                               left_list, data.StiffBoltsRight,
                                                               data, data.StiffRight.width, PD1.Data.DialogType.stiff_bolts, 
                                                               PD1.Data.Side.right, resMan);
                    SetLayout2();
                    break;

                // Seat bolt panels edit an upper and a lower bolt set together, each with the
                // length of the matching seat part. The main panel uses the right seat's lengths.
                case PD1.Data.DialogType.seat_bolts:
                    leftControl = new UsrCtrlBoltsSeatsBrackets(ThisExtension, pictureBox, left_list, data, 
					                                            PD1.Data.DialogType.seat_bolts, PD1.Data.Side.left, 
					                                            resMan, data.SeatBoltsUpperLeft, 
					                                            data.SeatBoltsLowerLeft, data.SeatLeft.upper.length, 
					                                            data.SeatLeft.lower.length);
                    mainControl = new UsrCtrlBoltsSeatsBrackets(ThisExtension, pictureBox, left_list, data, 
					                                            PD1.Data.DialogType.seat_bolts, PD1.Data.Side.main, 
					                                            resMan, data.SeatBoltsUpperMain, data.SeatBoltsLowerMain, 
					                                            data.SeatRight.upper.length, data.SeatRight.lower.length);
                    rightControl = new UsrCtrlBoltsSeatsBrackets(ThisExtension, pictureBox, left_list, data, 
					                                             PD1.Data.DialogType.seat_bolts, PD1.Data.Side.right, 
					                                             resMan, data.SeatBoltsUpperRight, data.SeatBoltsLowerRight, 
					                                             data.SeatRight.upper.length, data.SeatRight.lower.length);
                    SetLayout3();
                    break;

                // Bracket bolts use only left and right panels, with the upper and lower bracket
                // widths as the bolt lengths.
                case PD1.Data.DialogType.bracket_bolts:

                    leftControl = new UsrCtrlBoltsSeatsBrackets(ThisExtension, pictureBox, left_list, data, 
					                                            PD1.Data.DialogType.bracket_bolts, PD1.Data.Side.left, 
					                                            resMan, data.BracketBoltsUpperLeft,
                                                                data.BracketBoltsLowerLeft, data.BracketLeft.upper.width, 
					                                            data.BracketLeft.lower.width);
                    rightControl = new UsrCtrlBoltsSeatsBrackets(ThisExtension, pictureBox, left_list, data, 
					                                             PD1.Data.DialogType.bracket_bolts,
                                                                 PD1.Data.Side.right, resMan, data.BracketBoltsUpperRight, 
					                                             data.BracketBoltsLowerRight, data.BracketRight.upper.width, 
					                                             data.BracketRight.lower.width);
                    SetLayout2();
                    break;
            }
        }

        //*****************************************************************************
        // Methods

        //-------------------------------------------
        private void Initialize(PD1.Data data, PD1.Data.DialogType type,
                                ResourceManager ResourceManager)
        {
            // Stores the shared data and the type that every later method branches on.
            this.data = data;
            this.type = type;

            // setting containers
            controls = new List<REXExtensionControl>();
            pages = new List<TabPage>();
            this.resMan = ResourceManager;
        }

        //-------------------------------------------
        private void SetLayout2()
        {
            // Places the two panels on their pages. MainTabPage is left empty and is never added
            // to pages by this method.
            LeftTabPage.Controls.Add(leftControl);
            RightTabPage.Controls.Add(rightControl);

            // Clearing first means a repeated call replaces the recorded entries instead of
            // appending duplicates.
            controls.Clear();
            controls.Insert(0, leftControl);
            controls.Insert(1, rightControl);

            pages.Clear();
            pages.Insert(0, LeftTabPage);
            pages.Insert(1, RightTabPage);
        }

        //-------------------------------------------
        private void SetLayout3()
        {
            // Same as SetLayout2, but with the main panel on the middle page.
            LeftTabPage.Controls.Add(leftControl);
            MainTabPage.Controls.Add(mainControl);
            RightTabPage.Controls.Add(rightControl);

            controls.Clear();
            controls.Insert(0, leftControl);
            controls.Insert(1, mainControl);
            controls.Insert(2, rightControl);

            pages.Clear();
            pages.Insert(0, LeftTabPage);
            pages.Insert(1, MainTabPage);
            pages.Insert(2, RightTabPage);
        }

        //-------------------------------------------
        public bool IsPageVisible(PD1.Data.DialogType type, PD1.Data.Side side)
        {
            // Reads the selection flags once. Each type block below returns for left, main or
            // right, and anything unmatched falls through to true at the end.
            bool leftBeam = data.Selection.beamExistLeft;                // the left beam exist
            bool angle = data.Selection.angle;                           // if true then include angle operations
            bool stiff = data.Selection.stiff;                           // if true then include stiff operations
            bool seat = data.Selection.seat;                             // is seat included

            // the angle
            if (type == PD1.Data.DialogType.angle)
            {
                // Angle tabs follow only each angle's exist flag. The left beam is not checked
                // here.
                switch (side)
                {
                    case PD1.Data.Side.left:
                        return data.AngleLeft.exist;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return data.AngleRight.exist;
                }
            }

            // the specific plate
            if (type == PD1.Data.DialogType.plate)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        return data.PlateLeft.exist;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return data.PlateRight.exist;
                }
            }

            // the seat
            if (type == PD1.Data.DialogType.seat)
            {
                // Seat tabs are shown on both sides whatever the flags, and the main tab never is.
                switch (side)
                {
                    case PD1.Data.Side.left:
                        return true;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return true;
                }
            }

            // the stiffener panel
            if (type == PD1.Data.DialogType.stiffener)
            {
                // A left-side stiffener tab needs both a left beam and the stiffener selection.
                // The right side needs only the selection.
                switch (side)
                {
                    case PD1.Data.Side.left:
                        return (leftBeam) ? stiff : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return stiff;
                }
            }

            // side BRACKET
            if (type == PD1.Data.DialogType.bracket)
            {
                // Bracket tabs use the stiffener flag, with exactly the same rule as the stiffener
                // tabs.
                switch (side)
                {
                    case PD1.Data.Side.left:
                        return (leftBeam) ? stiff : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return stiff;
                }
            }

            // lower and upper SEAT
            if (type == PD1.Data.DialogType.sb_weld)
            {
                // A seat side counts as welded if its lower part is welded to the beam or to the
                // main member, or if its upper part exists and is welded to either.
                PD1.Data.SeatsParams SeatLeft = data.SeatLeft;
                PD1.Data.SeatsParams SeatRight = data.SeatRight;

                bool isSeatWeldedLeft = (SeatLeft.lower.joint2beam == PD1.Data.FixType.welded
                                        || (SeatLeft.upper.exist
                                        && SeatLeft.upper.joint2beam == PD1.Data.FixType.welded)
                                        || SeatLeft.lower.joint2main == PD1.Data.FixType.welded
                                        || (SeatLeft.upper.exist
                                        && SeatLeft.upper.joint2main == PD1.Data.FixType.welded));

                bool isSeatWeldedRight = (SeatRight.lower.joint2beam == PD1.Data.FixType.welded ||
                                        (SeatRight.upper.exist
                                        && SeatRight.upper.joint2beam == PD1.Data.FixType.welded)
                                        || SeatRight.lower.joint2main == PD1.Data.FixType.welded
                                        || (SeatRight.upper.exist
                                        && SeatRight.upper.joint2main == PD1.Data.FixType.welded));

                bool isBracketWeldedLeft = false;
                bool isBracketWeldedRight = false;

                // Brackets count as welded only for the b2c connection type. For other types only
                // the seat condition can make a weld tab visible.
                if (data.Global.connectionType == PD1.Data.GlobalParams.ConnectionType.b2c)
                {
                    isBracketWeldedLeft = stiff;
                    isBracketWeldedRight = stiff;
                }

                switch (side)
                {
                    case PD1.Data.Side.left:
                        // For example, with a left beam, no seat, stiff true and type b2c, the
                        // left tab is shown. With the same flags and another connection type it is
                        // hidden.
                        return (leftBeam) ? ((seat && isSeatWeldedLeft)
                                            ? true
                                            : ((stiff && isBracketWeldedLeft) ? true : false))
                                          : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return (seat && isSeatWeldedRight) ? true : ((stiff && isBracketWeldedRight) ? true : false);
                }
            }

            // the welds
            if (type == PD1.Data.DialogType.weld)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        // Shown if the left angle exists and is welded at either joint, or if a
                        // left plate exists. Otherwise the ternary's else part is stiff && the
                        // stiffener being welded to the beam, because && binds tighter than ?:.
                        return (leftBeam) ? ((data.AngleLeft.exist
                                             && (data.AngleLeft.joint2beam == PD1.Data.FixType.welded
                                             || data.AngleLeft.joint2main == PD1.Data.FixType.welded)) ? true :
                                             (data.PlateLeft.exist ? true : stiff
                                             && data.StiffLeft.joint2beam == PD1.Data.FixType.welded))
                                          : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        // Same as the left rule without the left-beam check: a welded angle, any
                        // right plate, or a stiffener welded to the beam.
                        return (data.AngleRight.exist && (data.AngleRight.joint2beam == PD1.Data.FixType.welded
                                                          || data.AngleRight.joint2main == PD1.Data.FixType.welded))
                                                     ? true
                                                     : (data.PlateRight.exist
                                                     ? true
                                                     : stiff && data.StiffRight.joint2beam == PD1.Data.FixType.welded);
                }
            }

            if (type == PD1.Data.DialogType.angle_bolts)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
						// Each angle-bolt tab needs the angle selection plus a bolted joint. The
						// main tab checks the right angle's joint to the main member.
						return leftBeam && angle && data.AngleLeft.joint2beam == PD1.Data.FixType.bolted;
                    case PD1.Data.Side.main:
						return angle && data.AngleRight.joint2main == PD1.Data.FixType.bolted;
                    case PD1.Data.Side.right:
                        return angle && data.AngleRight.joint2beam == PD1.Data.FixType.bolted;
                }
            }

            if (type == PD1.Data.DialogType.plate_bolts)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        // Tests data.Selection.plate rather than the plate's own exist flag,
                        // unlike the plate tab rule above.
                        return (leftBeam && data.Selection.plate && data.PlateLeft.joint2beam 
                                                                    == PD1.Data.FixType.bolted) ? true : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return (data.Selection.plate && data.PlateRight.joint2beam == PD1.Data.FixType.bolted)
                                                    ? true : false;
                }
            }

            if (type == PD1.Data.DialogType.seat_bolts)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        // The lower part is compared against default_method and the upper part
                        // against bolted. The upper part's exist flag is not consulted.
                        return (leftBeam && seat && (data.SeatLeft.lower.joint2beam == PD1.Data.FixType.default_method
                                || data.SeatLeft.upper.joint2beam == PD1.Data.FixType.bolted)) ? true : false;
                    case PD1.Data.Side.main:
                        // The main seat-bolt tab depends on the right seat's joints to the main
                        // member.
                        return (seat && (data.SeatRight.lower.joint2main == PD1.Data.FixType.default_method
                                || data.SeatRight.upper.joint2main == PD1.Data.FixType.bolted)) ? true : false;
                    case PD1.Data.Side.right:
                        return (seat && (data.SeatRight.lower.joint2beam == PD1.Data.FixType.default_method
                                || data.SeatRight.upper.joint2beam == PD1.Data.FixType.bolted)) ? true : false;
                }
            }

            if (type == PD1.Data.DialogType.bracket_bolts)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        // Bracket bolt tabs depend only on the stiffener flag, plus the left beam
                        // for the left side.
                        return (leftBeam) ? ((stiff) ? true : false) : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return (stiff) ? true : false;
                }
            }

            if (type == PD1.Data.DialogType.stiff_bolts)
            {
                switch (side)
                {
                    case PD1.Data.Side.left:
                        // Stiffener bolt tabs need the stiffener selection and a bolted joint
                        // between the stiffener and the beam.
                        return (leftBeam && stiff && (data.StiffLeft.joint2beam == PD1.Data.FixType.bolted)) ? true : false;
                    case PD1.Data.Side.main:
                        return false;
                    case PD1.Data.Side.right:
                        return (stiff && (data.StiffRight.joint2beam == PD1.Data.FixType.bolted)) ? true : false;
                }
            }
            // Reached for a type with no block above or an unmatched side, so such tabs stay
            // shown.
            return true;
        }

        //-------------------------------------------
        public void CopyRightToLeft()
        {
            // Does nothing unless the joint is marked symmetrical.
            if (data.Selection.symmetrical)
            {
                ((Common.Robot.Tools.RassExtensionDialInterface)rightControl).SetData();
                // Copies only the right-side parameters of the current type into the left ones.
                // The main panel's data is left as it is.
                switch (type)
                {
                    case PD1.Data.DialogType.angle:
                        data.AngleLeft.Copy(data.AngleRight);
                        break;
                    case PD1.Data.DialogType.bracket:
                        data.BracketLeft.Copy(data.BracketRight);
                        break;
                    case PD1.Data.DialogType.plate:
                        data.PlateLeft.Copy(data.PlateRight);
                        break;
                    case PD1.Data.DialogType.seat:
                        data.SeatLeft.Copy(data.SeatRight);
                        break;
                    case PD1.Data.DialogType.stiffener:
                        data.StiffLeft.Copy(data.StiffRight);
                        break;
                    case PD1.Data.DialogType.weld:
                        data.WeldsLeft.Copy(data.WeldsRight);
                        break;
                    case PD1.Data.DialogType.sb_weld:
                        data.SBWeldsLeft.Copy(data.SBWeldsRight);
                        break;
                    case PD1.Data.DialogType.angle_bolts:
                        data.AngleBoltsLeft.Copy(data.AngleBoltsRight);
                        break;
                    case PD1.Data.DialogType.plate_bolts:
                        data.PlateBoltsLeft.Copy(data.PlateBoltsRight);
                        break;
                    case PD1.Data.DialogType.seat_bolts:
                        // Seat and bracket bolts keep separate upper and lower sets, so both are
                        // copied.
                        data.SeatBoltsUpperLeft.Copy(data.SeatBoltsUpperRight);
                        data.SeatBoltsLowerLeft.Copy(data.SeatBoltsLowerRight);
                        break;
                    case PD1.Data.DialogType.stiff_bolts:
                        data.StiffBoltsLeft.Copy(data.StiffBoltsRight);
                        break;
                    case PD1.Data.DialogType.bracket_bolts:
                        data.BracketBoltsLowerLeft.Copy(data.BracketBoltsLowerRight);
                        data.BracketBoltsUpperLeft.Copy(data.BracketBoltsUpperRight);
                        break;
                }
                ((Common.Robot.Tools.RassExtensionDialInterface)leftControl).SetDialog();
            }
        }

        //-------------------------------------------
        #endregion

        //*****************************************************************************
        #region Interface

        //-------------------------------------------
        public void SetLayout()
        {
            // Adds every recorded page, not only the visible ones. Angles_Visible_Changed later
            // narrows the set.
            foreach (TabPage page in pages)
            {
                MainTabControl.Controls.Add(page);
            }
            // Every panel must implement RassExtensionDialInterface, otherwise this cast throws
            // InvalidCastException.
            foreach (Control c in controls)
            {
                ((Common.Robot.Tools.RassExtensionDialInterface)c).SetLayout();
            }
        }

        //-------------------------------------------
        public void SetDialog()
        {
            // Suppresses Angles_Visible_Changed while the panels are refreshed. It is reset after
            // the switch.
            ignoreEvents = true;
            // Angle and seat panels need joint information and the angle or seat objects from the
            // extension. Every other type refreshes through the plain interface call.
            Common.Robot.Tools.RassExtensionInterface i = (Common.Robot.Tools.RassExtensionInterface)ThisExtension;
            switch (type)
            {
                case PD1.Data.DialogType.angle:
                    ((UsrCtrlAngle)leftControl).SetDialog(i.GetJointInfo(), i.GetLeftAngle());
                    ((UsrCtrlAngle)rightControl).SetDialog(i.GetJointInfo(), i.GetRightAngle());
                    break;
                case PD1.Data.DialogType.seat:
                    ((UsrCtrlSeats)leftControl).SetDialog(i.GetJointInfo(), i.GetLUSeat(), i.GetLLSeat());
                    ((UsrCtrlSeats)rightControl).SetDialog(i.GetJointInfo(), i.GetRUSeat(), i.GetRLSeat());
                    break;
                default:
                    // Refreshes each panel in controls, including the main one when it exists.
                    foreach (Control c in controls)
                    {
                        ((Common.Robot.Tools.RassExtensionDialInterface)c).SetDialog();
                    }
                    break;
            }
            ignoreEvents = false;
        }

        //-------------------------------------------
        public void SetData()
        {
            // Writes every recorded panel's values back into the shared data, in left, main, right
            // order.
            foreach (Control c in controls)
            {
                ((Common.Robot.Tools.RassExtensionDialInterface)c).SetData();
            }
        }

        //-------------------------------------------
        public bool IsVisible()
        {
            // The whole control always reports itself visible. The per-tab choice is made in
            // IsPageVisible.
            return true;
        }

        private bool HasMainControl()
        {
            // True only for angle_bolts and seat_bolts, the two types that build a main panel.
            return mainControl != null;
        }

        //-------------------------------------------
        private void Angles_Visible_Changed(object sender, EventArgs e)
        {
            // Wired to both Load and VisibleChanged, so it runs on first load and on every show or
            // hide.
            if (ignoreEvents) return;

            // On hide, only the selected tab is remembered. SelectedIndex is -1 when there are no
            // tabs, which is stored as 0.
            if (!((UsrCtrlAngles)sender).Visible)
            {
                selectedTabIndex = (MainTabControl.SelectedIndex >= 0) ? MainTabControl.SelectedIndex : 0;
                return;
            }
            else if (false == data.Selection.beamExistLeft && !HasMainControl())
            {
                // With no left beam and no main panel there is only one side to edit. The tab
                // control is hidden and the right panel is moved onto this control directly.
                MainTabControl.Visible = false;
                rightControl.Parent = this;
            }
            else
            {
                MainTabControl.Visible = true;

                // add controls

                rightControl.Parent = RightTabPage;

                // Rebuilds pages from the current selection in left, main, right order. From here
                // on, pages holds only the visible tabs.
                pages.Clear();

                if (IsPageVisible(type, PD1.Data.Side.left))
                {
                    pages.Add(LeftTabPage);
                }
                if (IsPageVisible(type, PD1.Data.Side.main))
                {
                    pages.Add(MainTabPage);
                }
                if (IsPageVisible(type, PD1.Data.Side.right))
                {
                    pages.Add(RightTabPage);
                }

                // Removes every tab before adding the visible ones, so tabs hidden by a selection
                // change do not stay behind.
                MainTabControl.Controls.Clear();
                foreach (TabPage page in pages)
                {
                    MainTabControl.Controls.Add(page);
                }
            }
            // Reapplies the saved tab index, on both branches of the show path.
            MainTabControl.SelectedIndex = selectedTabIndex;
        }

        //-------------------------------------------
        #endregion


        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases designer components only on an explicit dispose. The base class then
            // disposes child controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlAngles));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.LeftTabPage = new System.Windows.Forms.TabPage();
            this.RightTabPage = new System.Windows.Forms.TabPage();
            this.MainTabPage = new System.Windows.Forms.TabPage();
            this.MainTabControl = new System.Windows.Forms.TabControl();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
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
            // LeftTabPage
            // 
            resources.ApplyResources(this.LeftTabPage, "LeftTabPage");
            this.LeftTabPage.Name = "LeftTabPage";
            this.LeftTabPage.UseVisualStyleBackColor = true;
            // 
            // RightTabPage
            // 
            resources.ApplyResources(this.RightTabPage, "RightTabPage");
            this.RightTabPage.Name = "RightTabPage";
            this.RightTabPage.UseVisualStyleBackColor = true;
            // 
            // MainTabPage
            // 
            resources.ApplyResources(this.MainTabPage, "MainTabPage");
            this.MainTabPage.Name = "MainTabPage";
            this.MainTabPage.UseVisualStyleBackColor = true;
            // 
            // MainTabControl
            // 
            resources.ApplyResources(this.MainTabControl, "MainTabControl");
            this.MainTabControl.Name = "MainTabControl";
            this.MainTabControl.SelectedIndex = 0;
            // 
            // UsrCtrlAngles
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.MainTabControl);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlAngles";
            this.Load += new System.EventHandler(this.Angles_Visible_Changed);
            this.VisibleChanged += new System.EventHandler(this.Angles_Visible_Changed);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

    }
}
