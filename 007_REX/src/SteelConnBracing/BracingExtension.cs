/*
 * Sets up a steel gusset bracing connection module inside the REX extension framework. It
 * overrides the framework's lifecycle hooks to build six editing pages: geometry, two bar pages,
 * two chord-connector pages and a plate page. It registers these pages as layouts and pushes the
 * shared data into them. The constructor creates one Data and one ResultsStore, which the pages
 * and the host reach through getters. When the product type is RobotAutomTool, OnCreate opens a
 * GussetCrossExtension session. That session is reloaded in OnSetData, saved in OnRun and re-read
 * when "RASS:" host commands arrive through Command, after which RefreshDialogs re-applies every
 * page and the form title.
 */
using System;
using Autodesk.REX.Common;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using App.SteelGussetCross;

namespace SteelConnBracing {
    /// <summary>
    /// Sealed subclass of REXExtension. The framework drives it by calling its On* overrides, and
    /// must call OnCreateDialogs before OnCreateLayout, OnSetDialogs and OnSetData, because those
    /// dereference the page fields it assigns.
    /// </summary>
    sealed class BracingExtension : REX.Common.REXExtension {
        /// <summary>
        /// Geometry page, created in OnCreateDialogs and null until then. It is public because
        /// Command reaches into its m_UsrCtrlRobotJointNoName member for the
        /// "RASS:UpdateJointsNoName" command.
        /// </summary>
        public REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlGeom geometryControl;
        /// <summary>
        /// Built in the constructor with this extension as owner. GetData and GetConnectionData
        /// both return this same instance, and the plate page receives it too. MaterialsChanged
        /// handling and ApplyDialogLocation write into its globalParams through ref arguments.
        /// </summary>
        private REX.DSteelConnGuss.Data data;
        /// <summary>
        /// Created in the constructor. GetResults and GetResultsStore return this one object under
        /// two different static types.
        /// </summary>
        private ResultsStore results;
        /// <summary>
        /// Created lazily by GetForm. UpdateFormTitle and ApplyDialogLocation set properties on it
        /// directly, so they rely on GetForm having run first.
        /// </summary>
        private REX.DSteelConnGussBracing.Resources.Dialogs.MainForm mainForm;
        /// <summary>
        /// Created lazily by GetMainControl, which GetControl also calls. OnCreateDialogs calls
        /// SetImageList on this field directly rather than through the getter.
        /// </summary>
        private REX.DSteelConnGussBracing.Resources.Dialogs.MainControl mainControl;
        /// <summary>
        /// The pages suffixed 13 are built with DiagSections.diag13, and those suffixed 24 with
        /// DiagSections.diag24. Both bar pages share one class and differ only in the bitmap
        /// manager and section passed to SetProperties.
        /// </summary>
        private REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars bars13Control;
        private REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars bars24Control;
        /// <summary>
        /// Chord connector pages for the two sections. They are configured through SetParameters,
        /// not SetProperties, and receive no fix bitmaps.
        /// </summary>
        private REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors connectors13Control;
        private REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors connectors24Control;
        private REX.DSteelConnGussComponents.UsrCtrlPlate plateControl;
        /// <summary>
        /// Assigned only in OnCreate when the product type is RobotAutomTool, so it stays null for
        /// any other product type. OnRun tests it for null before saving.
        /// </summary>
        private GussetCrossExtension robotSession;
        /// <summary>
        /// Set to true only for the length of robotSession.Save() in OnRun. While it is set, a
        /// "RASS:Refresh" command arriving through Command skips the reload, refresh and
        /// relocation. Other RASS commands are not gated by this flag.
        /// </summary>
        bool ignoreRefresh;

        /// <summary>
        /// Creates data and results before any lifecycle hook runs, so the getters return non-null
        /// objects from construction onward. Both objects receive this extension as their owner.
        /// </summary>
        public BracingExtension(REX.Common.REXApplication App)
            : base(App) {
            data = new REX.DSteelConnGuss.Data(this);
            results = new ResultsStore(this);
        }

       
        /// <summary>
        /// Returns null unless OnCreate ran with the RobotAutomTool product type.
        /// </summary>
        public GussetCrossExtension GetRobotSession() {
            return robotSession;
        }

        /// <summary>
        /// The four page getters return null until OnCreateDialogs has assigned the pages.
        /// </summary>
        public REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors GetChordConnectors13() {
            return connectors13Control;
        }

        public REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors GetChordConnectors24() {
            return connectors24Control;
        }

        public REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars GetBars13() {
            return bars13Control;
        }

        public REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars GetBars24() {
            return bars24Control;
        }



        /// <summary>
        /// Pushes the current state into every page in a fixed order, geometry first and plate
        /// last, then refreshes the title. Command calls it after each host-side reload, and
        /// OnSetDialogs calls it once at startup. Each page field must already be assigned, or the
        /// call throws.
        /// </summary>
        public void RefreshDialogs() {
            geometryControl.SetDialog();
            bars13Control.SetDialog();
            bars24Control.SetDialog();
            connectors13Control.SetDialog();
            connectors24Control.SetDialog();
            plateControl.SetDialog();
            UpdateFormTitle();
        }


        /// <summary>
        /// Base creation runs first, so the framework context is ready when the product type is
        /// read. For RobotAutomTool, the session is created and ImportAll pulls the host data
        /// immediately, before any dialog exists.
        /// </summary>
        public override void OnCreate() {
            base.OnCreate();
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                robotSession = new GussetCrossExtension(this);
                robotSession.ImportAll();
            }
        }

        /// <summary>
        /// Builds all six pages and their bitmap name tables. Each table is an array of resource
        /// ids that a BarsBitmapManager selects from by index. Within each block of ten, the shape
        /// order is L Up, 2L Up, L Down, 2L Down, C Web, 2C Web, C Up, 2C Up, C Down, 2C Down.
        /// Welded ids come before bolted ones.
        /// </summary>
        public override void OnCreateDialogs() {
            base.OnCreateDialogs();

            mainControl.SetImageList();

            // Passed to every MemberBitmapCheck call. The resource lookup in that method runs only
            // when this flag is true.
            bool memberAssert = false;

            geometryControl = new REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlGeom(this);

            // The tables are locals rather than fields, because each is handed by ref to a
            // BarsBitmapManager. The ref parameters let a manager replace these local references,
            // though not the caller's fields.
            string[] fixBitmaps, bar13Bar1, bar13Bar13, barConn13Bar4, barConn13Bar2, barConn13Bar24, bar13Bar3,
                     barConn24Bar1, barConn24Bar13, bar24Bar4, bar24Bar2, bar24Bar24, barConn24Bar3,
                     conn13Bar1, conn13Bar13, chordConn13Bar4, chordConn13Bar2, conn13Bar3,
                     chordConn24Bar1, conn24Bar4, conn24Bar2, conn24Bar24, chordConn24Bar3,
                     plateBars, plateBitmaps;

            // Nine fix-bitmap ids. The same array goes to both bar pages through SetProperties, so
            // the two pages share one instance.
            fixBitmaps = new[] { "bar_fixl1", "bar_fixl3", "bar_fixl2", "bar_fixl4", "bar_fixl1", "bar_fixl3", "bar_fixc1", "bar_fixc2", "bar_fixc3" };
            MemberBitmapCheck(fixBitmaps, memberAssert);
            // Twenty ids: indices 0 to 9 are welded and 10 to 19 are bolted. For example, index 12
            // is the bolted L Down entry, "Bar13_bar1_LDown_Bolted", which is the third shape in
            // the bolted block.
            bar13Bar1 = new[] { "Bar13_bar1_LUp_Welded", "Bar13_bar1_2LUp_Welded", "Bar13_bar1_LDown_Welded", "Bar13_bar1_2LDown_Welded", "Bar13_bar1_CWeb_Welded", "Bar13_bar1_2CWeb_Welded", "Bar13_bar1_CUp_Welded", "Bar13_bar1_2CUp_Welded", "Bar13_bar1_CDown_Welded","Bar13_bar1_2CDown_Welded",
                                "Bar13_bar1_LUp_Bolted", "Bar13_bar1_2LUp_Bolted", "Bar13_bar1_LDown_Bolted", "Bar13_bar1_2LDown_Bolted", "Bar13_bar1_CWeb_Bolted", "Bar13_bar1_2CWeb_Bolted", "Bar13_bar1_CUp_Bolted", "Bar13_bar1_2CUp_Bolted", "Bar13_bar1_CDown_Bolted","Bar13_bar1_2CDown_Bolted" };
            MemberBitmapCheck(bar13Bar1, memberAssert);
            bar13Bar13 = new[] { "Bar13_bar13_LUp_Welded", "Bar13_bar13_2LUp_Welded","Bar13_bar13_LDown_Welded", "Bar13_bar13_2LDown_Welded",
                                "Bar13_bar13_CWeb_Welded", "Bar13_bar13_2CWeb_Welded", "Bar13_bar13_CUp_Welded", "Bar13_bar13_2CUp_Welded", "Bar13_bar13_CDown_Welded","Bar13_bar13_2CDown_Welded",
                                "Bar13_bar13_LUp_Bolted", "Bar13_bar13_2LUp_Bolted","Bar13_bar13_LDown_Bolted", "Bar13_bar13_2LDown_Bolted","Bar13_bar13_CWeb_Bolted", "Bar13_bar13_2CWeb_Bolted",
                                "Bar13_bar13_CUp_Bolted", "Bar13_bar13_2CUp_Bolted", "Bar13_bar13_CDown_Bolted","Bar13_bar13_2CDown_Bolted" };
            MemberBitmapCheck(bar13Bar13, memberAssert);
            // Thirty ids. Indices 20 to 29 repeat the welded names at 0 to 9, so index 23 resolves
            // to the same resource as index 3, "BarConn13_bar4_2LDown_Welded".
            barConn13Bar4 = new[] { "BarConn13_bar4_LUp_Welded", "BarConn13_bar4_2LUp_Welded", "BarConn13_bar4_LDown_Welded", "BarConn13_bar4_2LDown_Welded",
                                "BarConn13_bar4_CWeb_Welded", "BarConn13_bar4_2CWeb_Welded", "BarConn13_bar4_CUp_Welded", "BarConn13_bar4_2CUp_Welded","BarConn13_bar4_CDown_Welded", "BarConn13_bar4_2CDown_Welded",
                                "BarConn13_bar4_LUp_Bolted", "BarConn13_bar4_2LUp_Bolted", "BarConn13_bar4_LDown_Bolted", "BarConn13_bar4_2LDown_Bolted", "BarConn13_bar4_CWeb_Bolted", "BarConn13_bar4_2CWeb_Bolted",
                                "BarConn13_bar4_CUp_Bolted", "BarConn13_bar4_2CUp_Bolted","BarConn13_bar4_CDown_Bolted", "BarConn13_bar4_2CDown_Bolted",
                                "BarConn13_bar4_LUp_Welded", "BarConn13_bar4_2LUp_Welded", "BarConn13_bar4_LDown_Welded", "BarConn13_bar4_2LDown_Welded",
                                "BarConn13_bar4_CWeb_Welded", "BarConn13_bar4_2CWeb_Welded", "BarConn13_bar4_CUp_Welded", "BarConn13_bar4_2CUp_Welded","BarConn13_bar4_CDown_Welded", "BarConn13_bar4_2CDown_Welded" };
            MemberBitmapCheck(fixBitmaps, memberAssert);
            // Same 30-entry layout as barConn13Bar4, with 20 to 29 repeating the welded names,
            // built for the bar2 position.
            barConn13Bar2 = new[] { "BarConn13_bar2_LUp_Welded", "BarConn13_bar2_2LUp_Welded", "BarConn13_bar2_LDown_Welded", "BarConn13_bar2_2LDown_Welded", "BarConn13_bar2_CWeb_Welded", "BarConn13_bar2_2CWeb_Welded", "BarConn13_bar2_CUp_Welded", "BarConn13_bar2_2CUp_Welded", "BarConn13_bar2_CDown_Welded","BarConn13_bar2_2CDown_Welded",
                                "BarConn13_bar2_LUp_Bolted", "BarConn13_bar2_2LUp_Bolted", "BarConn13_bar2_LDown_Bolted", "BarConn13_bar2_2LDown_Bolted", "BarConn13_bar2_CWeb_Bolted", "BarConn13_bar2_2CWeb_Bolted",
                                "BarConn13_bar2_CUp_Bolted", "BarConn13_bar2_2CUp_Bolted", "BarConn13_bar2_CDown_Bolted","BarConn13_bar2_2CDown_Bolted",
                                "BarConn13_bar2_LUp_Welded", "BarConn13_bar2_2LUp_Welded", "BarConn13_bar2_LDown_Welded", "BarConn13_bar2_2LDown_Welded", "BarConn13_bar2_CWeb_Welded", "BarConn13_bar2_2CWeb_Welded", "BarConn13_bar2_CUp_Welded", "BarConn13_bar2_2CUp_Welded", "BarConn13_bar2_CDown_Welded","BarConn13_bar2_2CDown_Welded" };
            // Thirty ids for the bar24 position in section 13. This array is passed both to the
            // bars13 manager and to the connectors13 manager.
            barConn13Bar24 = new[] { "BarConn13_bar24_LUp_Welded", "BarConn13_bar24_2LUp_Welded","BarConn13_bar24_LDown_Welded", "BarConn13_bar24_2LDown_Welded","BarConn13_bar24_CWeb_Welded", "BarConn13_bar24_2CWeb_Welded",
                                "BarConn13_bar24_CUp_Welded", "BarConn13_bar24_2CUp_Welded", "BarConn13_bar24_CDown_Welded","BarConn13_bar24_2CDown_Welded","BarConn13_bar24_LUp_Bolted", "BarConn13_bar24_2LUp_Bolted","BarConn13_bar24_LDown_Bolted", "BarConn13_bar24_2LDown_Bolted",
                                "BarConn13_bar24_CWeb_Bolted", "BarConn13_bar24_2CWeb_Bolted","BarConn13_bar24_CUp_Bolted", "BarConn13_bar24_2CUp_Bolted","BarConn13_bar24_CDown_Bolted", "BarConn13_bar24_2CDown_Bolted",
                                "BarConn13_bar24_LUp_Welded", "BarConn13_bar24_2LUp_Welded","BarConn13_bar24_LDown_Welded", "BarConn13_bar24_2LDown_Welded","BarConn13_bar24_CWeb_Welded", "BarConn13_bar24_2CWeb_Welded",
                                "BarConn13_bar24_CUp_Welded", "BarConn13_bar24_2CUp_Welded", "BarConn13_bar24_CDown_Welded","BarConn13_bar24_2CDown_Welded" };
            MemberBitmapCheck(barConn13Bar24, memberAssert);
            // Twenty ids: the welded block, then the bolted block, for the bar3 position.
            bar13Bar3 = new[] { "Bar13_bar3_LUp_Welded", "Bar13_bar3_2LUp_Welded", "Bar13_bar3_LDown_Welded","Bar13_bar3_2LDown_Welded", "Bar13_bar3_CWeb_Welded", "Bar13_bar3_2CWeb_Welded",
                                "Bar13_bar3_CUp_Welded", "Bar13_bar3_2CUp_Welded", "Bar13_bar3_CDown_Welded","Bar13_bar3_2CDown_Welded","Bar13_bar3_LUp_Bolted", "Bar13_bar3_2LUp_Bolted", "Bar13_bar3_LDown_Bolted", "Bar13_bar3_2LDown_Bolted", "Bar13_bar3_CWeb_Bolted", "Bar13_bar3_2CWeb_Bolted",
                                "Bar13_bar3_CUp_Bolted", "Bar13_bar3_2CUp_Bolted", "Bar13_bar3_CDown_Bolted","Bar13_bar3_2CDown_Bolted" };
            MemberBitmapCheck(fixBitmaps, memberAssert);
            // The page object is created first and wired afterwards through SetProperties, because
            // it has no constructor parameters.
            bars13Control = new REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars();
            // The six tables go to the manager in the order bar1, barConn bar4, bar13, barConn
            // bar2, bar3, barConn bar24. Of the four angle-offset slots, section 13 fills the
            // first and third, Bar1 and Bar3, and leaves the second and fourth null.
            bars13Control.SetProperties(this, new REX.DSteelConnGussBracing.Resources.Dialogs.BarsBitmapManager(this, ref bar13Bar1, ref barConn13Bar4, ref bar13Bar13, ref barConn13Bar2, ref bar13Bar3, ref barConn13Bar24, REX.DSteelConnGussBracing.DiagSections.diag13, REX.DSteelConnGussBracing.Properties.Resources.Bar13Bar1AngleOffset(), null, REX.DSteelConnGussBracing.Properties.Resources.Bar13Bar3AngleOffset(), null), fixBitmaps, REX.DSteelConnGussBracing.DiagSections.diag13);

            // Twenty ids for the bar1 position in section 24, welded block then bolted block.
            barConn24Bar1 = new[] { "BarConn24_bar1_LUp_Welded", "BarConn24_bar1_2LUp_Welded", "BarConn24_bar1_LDown_Welded", "BarConn24_bar1_2LDown_Welded",
                                "BarConn24_bar1_CWeb_Welded", "BarConn24_bar1_2CWeb_Welded", "BarConn24_bar1_CUp_Welded", "BarConn24_bar1_2CUp_Welded", "BarConn24_bar1_CDown_Welded","BarConn24_bar1_2CDown_Welded",
                                "BarConn24_bar1_LUp_Bolted", "BarConn24_bar1_2LUp_Bolted", "BarConn24_bar1_LDown_Bolted", "BarConn24_bar1_2LDown_Bolted", "BarConn24_bar1_CWeb_Bolted", "BarConn24_bar1_2CWeb_Bolted",
                                "BarConn24_bar1_CUp_Bolted", "BarConn24_bar1_2CUp_Bolted", "BarConn24_bar1_CDown_Bolted","BarConn24_bar1_2CDown_Bolted" };
            MemberBitmapCheck(barConn24Bar1, memberAssert);
            // Twenty ids. This array is later passed to the connectors24 manager as well.
            barConn24Bar13 = new[] { "BarConn24_bar13_LUp_Welded", "BarConn24_bar13_2LUp_Welded", "BarConn24_bar13_LDown_Welded", "BarConn24_bar13_2LDown_Welded", "BarConn24_bar13_CWeb_Welded", "BarConn24_bar13_2CWeb_Welded", "BarConn24_bar13_CUp_Welded", "BarConn24_bar13_2CUp_Welded", "BarConn24_bar13_CDown_Welded","BarConn24_bar13_2CDown_Welded",
                                "BarConn24_bar13_LUp_Bolted", "BarConn24_bar13_2LUp_Bolted", "BarConn24_bar13_LDown_Bolted", "BarConn24_bar13_2LDown_Bolted", "BarConn24_bar13_CWeb_Bolted", "BarConn24_bar13_2CWeb_Bolted",
                                "BarConn24_bar13_CUp_Bolted", "BarConn24_bar13_2CUp_Bolted", "BarConn24_bar13_CDown_Bolted","BarConn24_bar13_2CDown_Bolted" };
            MemberBitmapCheck(barConn24Bar13, memberAssert);
            bar24Bar4 = new[] { "Bar24_bar4_LUp_Welded", "Bar24_bar4_2LUp_Welded", "Bar24_bar4_LDown_Welded","Bar24_bar4_2LDown_Welded", "Bar24_bar4_CWeb_Welded", "Bar24_bar4_2CWeb_Welded",
                                "Bar24_bar4_CUp_Welded", "Bar24_bar4_2CUp_Welded", "Bar24_bar4_CDown_Welded","Bar24_bar4_2CDown_Welded","Bar24_bar4_LUp_Bolted", "Bar24_bar4_2LUp_Bolted", "Bar24_bar4_LDown_Bolted", "Bar24_bar4_2LDown_Bolted", "Bar24_bar4_CWeb_Bolted", "Bar24_bar4_2CWeb_Bolted",
                                "Bar24_bar4_CUp_Bolted", "Bar24_bar4_2CUp_Bolted", "Bar24_bar4_CDown_Bolted","Bar24_bar4_2CDown_Bolted" };
            MemberBitmapCheck(bar24Bar4, memberAssert);
            bar24Bar2 = new[] { "Bar24_bar2_LUp_Welded", "Bar24_bar2_2LUp_Welded", "Bar24_bar2_LDown_Welded","Bar24_bar2_2LDown_Welded", "Bar24_bar2_CWeb_Welded", "Bar24_bar2_2CWeb_Welded",
                                "Bar24_bar2_CUp_Welded", "Bar24_bar2_2CUp_Welded", "Bar24_bar2_CDown_Welded","Bar24_bar2_2CDown_Welded","Bar24_bar2_LUp_Bolted", "Bar24_bar2_2LUp_Bolted", "Bar24_bar2_LDown_Bolted", "Bar24_bar2_2LDown_Bolted", "Bar24_bar2_CWeb_Bolted", "Bar24_bar2_2CWeb_Bolted",
                                "Bar24_bar2_CUp_Bolted", "Bar24_bar2_2CUp_Bolted", "Bar24_bar2_CDown_Bolted","Bar24_bar2_2CDown_Bolted" };
            MemberBitmapCheck(bar24Bar2, memberAssert);
            bar24Bar24 = new[] { "Bar24_bar24_LUp_Welded", "Bar24_bar24_2LUp_Welded", "Bar24_bar24_LDown_Welded","Bar24_bar24_2LDown_Welded", "Bar24_bar24_CWeb_Welded", "Bar24_bar24_2CWeb_Welded",
                                "Bar24_bar24_CUp_Welded", "Bar24_bar24_2CUp_Welded", "Bar24_bar24_CDown_Welded","Bar24_bar24_2CDown_Welded","Bar24_bar24_LUp_Bolted", "Bar24_bar24_2LUp_Bolted", "Bar24_bar24_LDown_Bolted", "Bar24_bar24_2LDown_Bolted", "Bar24_bar24_CWeb_Bolted", "Bar24_bar24_2CWeb_Bolted",
                                "Bar24_bar24_CUp_Bolted", "Bar24_bar24_2CUp_Bolted", "Bar24_bar24_CDown_Bolted","Bar24_bar24_2CDown_Bolted" };
            MemberBitmapCheck(bar24Bar24, memberAssert);
            barConn24Bar3 = new[] { "BarConn24_bar3_LUp_Welded", "BarConn24_bar3_2LUp_Welded", "BarConn24_bar3_LDown_Welded","BarConn24_bar3_2LDown_Welded", "BarConn24_bar3_CWeb_Welded", "BarConn24_bar3_2CWeb_Welded",
                                "BarConn24_bar3_CUp_Welded", "BarConn24_bar3_2CUp_Welded", "BarConn24_bar3_CDown_Welded","BarConn24_bar3_2CDown_Welded","BarConn24_bar3_LUp_Bolted", "BarConn24_bar3_2LUp_Bolted", "BarConn24_bar3_LDown_Bolted", "BarConn24_bar3_2LDown_Bolted", "BarConn24_bar3_CWeb_Bolted", "BarConn24_bar3_2CWeb_Bolted",
                                "BarConn24_bar3_CUp_Bolted", "BarConn24_bar3_2CUp_Bolted", "BarConn24_bar3_CDown_Bolted","BarConn24_bar3_2CDown_Bolted" };
            MemberBitmapCheck(barConn24Bar3, memberAssert);
            // Mirrors bars13Control for section 24 and receives the same fixBitmaps array.
            bars24Control = new REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlBars();
            // Compared with section 13, the angle offsets move to the second and fourth slots,
            // Bar2 and Bar4, and the first and third are null. The table order is barConn bar1,
            // bar4, barConn bar13, bar2, barConn bar3, bar24.
            bars24Control.SetProperties(this, new REX.DSteelConnGussBracing.Resources.Dialogs.BarsBitmapManager(this, ref barConn24Bar1, ref bar24Bar4, ref barConn24Bar13, ref bar24Bar2, ref barConn24Bar3, ref bar24Bar24, REX.DSteelConnGussBracing.DiagSections.diag24, null, REX.DSteelConnGussBracing.Properties.Resources.Bar24Bar2AngleOffset(), null, REX.DSteelConnGussBracing.Properties.Resources.Bar24Bar4AngleOffset()), fixBitmaps, REX.DSteelConnGussBracing.DiagSections.diag24);

            // Thirty ids: 20 welded and bolted ids, then ten "_CM66" welded ids. The CM66 block
            // lists the six L and C Web shapes, then repeats LUp, 2LUp, LDown and 2LDown. So index
            // 26 resolves to the same resource as index 20.
            conn13Bar1 = new[] { "Conn13_bar1_LUp_Welded", "Conn13_bar1_2LUp_Welded", "Conn13_bar1_LDown_Welded",
                                "Conn13_bar1_2LDown_Welded", "Conn13_bar1_CWeb_Welded", "Conn13_bar1_2CWeb_Welded", "Conn13_bar1_CUp_Welded",
                                "Conn13_bar1_2CUp_Welded", "Conn13_bar1_CDown_Welded", "Conn13_bar1_2CDown_Welded", "Conn13_bar1_LUp_Bolted",
                                "Conn13_bar1_2LUp_Bolted", "Conn13_bar1_LDown_Bolted", "Conn13_bar1_2LDown_Bolted", "Conn13_bar1_CWeb_Bolted",
                                "Conn13_bar1_2CWeb_Bolted", "Conn13_bar1_CUp_Bolted", "Conn13_bar1_2CUp_Bolted", "Conn13_bar1_CDown_Bolted",
                                "Conn13_bar1_2CDown_Bolted", "Conn13_bar1_LUp_Welded_CM66", "Conn13_bar1_2LUp_Welded_CM66", "Conn13_bar1_LDown_Welded_CM66",
                                "Conn13_bar1_2LDown_Welded_CM66", "Conn13_bar1_CWeb_Welded_CM66", "Conn13_bar1_2CWeb_Welded_CM66",
                                "Conn13_bar1_LUp_Welded_CM66", "Conn13_bar1_2LUp_Welded_CM66", "Conn13_bar1_LDown_Welded_CM66",
                                "Conn13_bar1_2LDown_Welded_CM66" };
            MemberBitmapCheck(fixBitmaps, memberAssert);
            // Same 30-entry layout as conn13Bar1, for the bar13 position.
            conn13Bar13 = new[] { "Conn13_bar13_LUp_Welded", "Conn13_bar13_2LUp_Welded", "Conn13_bar13_LDown_Welded",
                                "Conn13_bar13_2LDown_Welded", "Conn13_bar13_CWeb_Welded", "Conn13_bar13_2CWeb_Welded", "Conn13_bar13_CUp_Welded",
                                "Conn13_bar13_2CUp_Welded", "Conn13_bar13_CDown_Welded", "Conn13_bar13_2CDown_Welded", "Conn13_bar13_LUp_Bolted",
                                "Conn13_bar13_2LUp_Bolted", "Conn13_bar13_LDown_Bolted", "Conn13_bar13_2LDown_Bolted", "Conn13_bar13_CWeb_Bolted",
                                "Conn13_bar13_2CWeb_Bolted", "Conn13_bar13_CUp_Bolted", "Conn13_bar13_2CUp_Bolted", "Conn13_bar13_CDown_Bolted",
                                "Conn13_bar13_2CDown_Bolted", "Conn13_bar13_LUp_Welded_CM66", "Conn13_bar13_2LUp_Welded_CM66", "Conn13_bar13_LDown_Welded_CM66",
                                "Conn13_bar13_2LDown_Welded_CM66", "Conn13_bar13_CWeb_Welded_CM66", "Conn13_bar13_2CWeb_Welded_CM66",
                                "Conn13_bar13_LUp_Welded_CM66", "Conn13_bar13_2LUp_Welded_CM66", "Conn13_bar13_LDown_Welded_CM66",
                                "Conn13_bar13_2LDown_Welded_CM66" };
            MemberBitmapCheck(conn13Bar13, memberAssert);
            // Holds the same 30 names in the same order as barConn13Bar4, but as a separate array
            // instance for the connectors13 manager.
            chordConn13Bar4 = new[] { "BarConn13_bar4_LUp_Welded", "BarConn13_bar4_2LUp_Welded", "BarConn13_bar4_LDown_Welded", "BarConn13_bar4_2LDown_Welded", "BarConn13_bar4_CWeb_Welded", "BarConn13_bar4_2CWeb_Welded", "BarConn13_bar4_CUp_Welded", "BarConn13_bar4_2CUp_Welded",
                                "BarConn13_bar4_CDown_Welded", "BarConn13_bar4_2CDown_Welded", "BarConn13_bar4_LUp_Bolted", "BarConn13_bar4_2LUp_Bolted", "BarConn13_bar4_LDown_Bolted", "BarConn13_bar4_2LDown_Bolted", "BarConn13_bar4_CWeb_Bolted",
                                "BarConn13_bar4_2CWeb_Bolted", "BarConn13_bar4_CUp_Bolted", "BarConn13_bar4_2CUp_Bolted", "BarConn13_bar4_CDown_Bolted", "BarConn13_bar4_2CDown_Bolted",
                                "BarConn13_bar4_LUp_Welded", "BarConn13_bar4_2LUp_Welded", "BarConn13_bar4_LDown_Welded", "BarConn13_bar4_2LDown_Welded",
                                "BarConn13_bar4_CWeb_Welded", "BarConn13_bar4_2CWeb_Welded", "BarConn13_bar4_CUp_Welded", "BarConn13_bar4_2CUp_Welded",
                                "BarConn13_bar4_CDown_Welded", "BarConn13_bar4_2CDown_Welded" };
            MemberBitmapCheck(chordConn13Bar4, memberAssert);
            // Same names and order as barConn13Bar2, as a separate instance.
            chordConn13Bar2 = new[] { "BarConn13_bar2_LUp_Welded", "BarConn13_bar2_2LUp_Welded", "BarConn13_bar2_LDown_Welded", "BarConn13_bar2_2LDown_Welded", "BarConn13_bar2_CWeb_Welded", "BarConn13_bar2_2CWeb_Welded", "BarConn13_bar2_CUp_Welded", "BarConn13_bar2_2CUp_Welded",
                                "BarConn13_bar2_CDown_Welded", "BarConn13_bar2_2CDown_Welded", "BarConn13_bar2_LUp_Bolted", "BarConn13_bar2_2LUp_Bolted", "BarConn13_bar2_LDown_Bolted", "BarConn13_bar2_2LDown_Bolted", "BarConn13_bar2_CWeb_Bolted",
                                "BarConn13_bar2_2CWeb_Bolted", "BarConn13_bar2_CUp_Bolted","BarConn13_bar2_2CUp_Bolted", "BarConn13_bar2_CDown_Bolted", "BarConn13_bar2_2CDown_Bolted",
                                "BarConn13_bar2_LUp_Welded", "BarConn13_bar2_2LUp_Welded", "BarConn13_bar2_LDown_Welded", "BarConn13_bar2_2LDown_Welded", "BarConn13_bar2_CWeb_Welded", "BarConn13_bar2_2CWeb_Welded", "BarConn13_bar2_CUp_Welded", "BarConn13_bar2_2CUp_Welded",
                                "BarConn13_bar2_CDown_Welded", "BarConn13_bar2_2CDown_Welded" };
            MemberBitmapCheck(chordConn13Bar2, memberAssert);
            // Same 20-plus-CM66 layout as conn13Bar1, for the bar3 position.
            conn13Bar3 = new[] { "Conn13_bar3_LUp_Welded", "Conn13_bar3_2LUp_Welded", "Conn13_bar3_LDown_Welded",
                                "Conn13_bar3_2LDown_Welded", "Conn13_bar3_CWeb_Welded", "Conn13_bar3_2CWeb_Welded", "Conn13_bar3_CUp_Welded",
                                "Conn13_bar3_2CUp_Welded", "Conn13_bar3_CDown_Welded", "Conn13_bar3_2CDown_Welded", "Conn13_bar3_LUp_Bolted",
                                "Conn13_bar3_2LUp_Bolted", "Conn13_bar3_LDown_Bolted", "Conn13_bar3_2LDown_Bolted", "Conn13_bar3_CWeb_Bolted", "Conn13_bar3_2CWeb_Bolted",
                                "Conn13_bar3_CUp_Bolted", "Conn13_bar3_2CUp_Bolted", "Conn13_bar3_CDown_Bolted","Conn13_bar3_2CDown_Bolted",
                                "Conn13_bar3_LUp_Welded_CM66", "Conn13_bar3_2LUp_Welded_CM66", "Conn13_bar3_LDown_Welded_CM66",
                                "Conn13_bar3_2LDown_Welded_CM66", "Conn13_bar3_CWeb_Welded_CM66", "Conn13_bar3_2CWeb_Welded_CM66",
                                "Conn13_bar3_LUp_Welded_CM66", "Conn13_bar3_2LUp_Welded_CM66", "Conn13_bar3_LDown_Welded_CM66",
                                "Conn13_bar3_2LDown_Welded_CM66" };
            MemberBitmapCheck(conn13Bar3, memberAssert);
            connectors13Control = new REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors();
            // The connector manager receives no angle offsets, so all four slots are null. Its
            // sixth table is barConn13Bar24, the same array instance the bars13 manager received.
            connectors13Control.SetParameters(this, new REX.DSteelConnGussBracing.Resources.Dialogs.BarsBitmapManager(this, ref conn13Bar1, ref chordConn13Bar4, ref conn13Bar13, ref chordConn13Bar2, ref conn13Bar3, ref barConn13Bar24, REX.DSteelConnGussBracing.DiagSections.diag13, null, null, null, null), REX.DSteelConnGussBracing.DiagSections.diag13);

            // Same names and order as the 20 BarConn24 bar1 ids, extended with ten repeated welded
            // names to reach thirty.
            chordConn24Bar1 = new[] { "BarConn24_bar1_LUp_Welded", "BarConn24_bar1_2LUp_Welded", "BarConn24_bar1_LDown_Welded", "BarConn24_bar1_2LDown_Welded", "BarConn24_bar1_CWeb_Welded", "BarConn24_bar1_2CWeb_Welded", "BarConn24_bar1_CUp_Welded", "BarConn24_bar1_2CUp_Welded",
                                "BarConn24_bar1_CDown_Welded", "BarConn24_bar1_2CDown_Welded","BarConn24_bar1_LUp_Bolted", "BarConn24_bar1_2LUp_Bolted", "BarConn24_bar1_LDown_Bolted", "BarConn24_bar1_2LDown_Bolted", "BarConn24_bar1_CWeb_Bolted", "BarConn24_bar1_2CWeb_Bolted", "BarConn24_bar1_CUp_Bolted", "BarConn24_bar1_2CUp_Bolted",
                                "BarConn24_bar1_CDown_Bolted", "BarConn24_bar1_2CDown_Bolted",
                                "BarConn24_bar1_LUp_Welded", "BarConn24_bar1_2LUp_Welded", "BarConn24_bar1_LDown_Welded", "BarConn24_bar1_2LDown_Welded", "BarConn24_bar1_CWeb_Welded", "BarConn24_bar1_2CWeb_Welded", "BarConn24_bar1_CUp_Welded", "BarConn24_bar1_2CUp_Welded",
                                "BarConn24_bar1_CDown_Welded", "BarConn24_bar1_2CDown_Welded" };
            MemberBitmapCheck(chordConn24Bar1, memberAssert);
            // Twenty welded and bolted ids followed by ten CM66 welded ids, in the same pattern as
            // conn13Bar1.
            conn24Bar4 = new[] { "Conn24_bar4_LUp_Welded", "Conn24_bar4_2LUp_Welded", "Conn24_bar4_LDown_Welded", "Conn24_bar4_2LDown_Welded", "Conn24_bar4_CWeb_Welded", "Conn24_bar4_2CWeb_Welded", "Conn24_bar4_CUp_Welded", "Conn24_bar4_2CUp_Welded",
                                "Conn24_bar4_CDown_Welded", "Conn24_bar4_2CDown_Welded","Conn24_bar4_LUp_Bolted", "Conn24_bar4_2LUp_Bolted", "Conn24_bar4_LDown_Bolted", "Conn24_bar4_2LDown_Bolted", "Conn24_bar4_CWeb_Bolted", "Conn24_bar4_2CWeb_Bolted", "Conn24_bar4_CUp_Bolted", "Conn24_bar4_2CUp_Bolted",
                                "Conn24_bar4_CDown_Bolted", "Conn24_bar4_2CDown_Bolted",
                                "Conn24_bar4_LUp_Welded_CM66", "Conn24_bar4_2LUp_Welded_CM66", "Conn24_bar4_LDown_Welded_CM66", "Conn24_bar4_2LDown_Welded_CM66", "Conn24_bar4_CWeb_Welded_CM66", "Conn24_bar4_2CWeb_Welded_CM66", "Conn24_bar4_LUp_Welded_CM66", "Conn24_bar4_2LUp_Welded_CM66",
                                "Conn24_bar4_LDown_Welded_CM66", "Conn24_bar4_2LDown_Welded_CM66" };
            MemberBitmapCheck(conn24Bar4, memberAssert);
            conn24Bar2 = new[] { "Conn24_bar2_LUp_Welded", "Conn24_bar2_2LUp_Welded", "Conn24_bar2_LDown_Welded", "Conn24_bar2_2LDown_Welded", "Conn24_bar2_CWeb_Welded", "Conn24_bar2_2CWeb_Welded", "Conn24_bar2_CUp_Welded", "Conn24_bar2_2CUp_Welded",
                                "Conn24_bar2_CDown_Welded", "Conn24_bar2_2CDown_Welded","Conn24_bar2_LUp_Bolted", "Conn24_bar2_2LUp_Bolted", "Conn24_bar2_LDown_Bolted", "Conn24_bar2_2LDown_Bolted", "Conn24_bar2_CWeb_Bolted", "Conn24_bar2_2CWeb_Bolted", "Conn24_bar2_CUp_Bolted", "Conn24_bar2_2CUp_Bolted",
                                "Conn24_bar2_CDown_Bolted", "Conn24_bar2_2CDown_Bolted",
                                "Conn24_bar2_LUp_Welded_CM66", "Conn24_bar2_2LUp_Welded_CM66", "Conn24_bar2_LDown_Welded_CM66", "Conn24_bar2_2LDown_Welded_CM66", "Conn24_bar2_CWeb_Welded_CM66", "Conn24_bar2_2CWeb_Welded_CM66", "Conn24_bar2_LUp_Welded_CM66", "Conn24_bar2_2LUp_Welded_CM66",
                                "Conn24_bar2_LDown_Welded_CM66", "Conn24_bar2_2LDown_Welded_CM66" };
            MemberBitmapCheck(conn24Bar2, memberAssert);
            conn24Bar24 = new[] { "Conn24_bar24_LUp_Welded", "Conn24_bar24_2LUp_Welded", "Conn24_bar24_LDown_Welded", "Conn24_bar24_2LDown_Welded", "Conn24_bar24_CWeb_Welded", "Conn24_bar24_2CWeb_Welded", "Conn24_bar24_CUp_Welded", "Conn24_bar24_2CUp_Welded",
                                "Conn24_bar24_CDown_Welded", "Conn24_bar24_2CDown_Welded","Conn24_bar24_LUp_Bolted", "Conn24_bar24_2LUp_Bolted", "Conn24_bar24_LDown_Bolted", "Conn24_bar24_2LDown_Bolted", "Conn24_bar24_CWeb_Bolted", "Conn24_bar24_2CWeb_Bolted", "Conn24_bar24_CUp_Bolted", "Conn24_bar24_2CUp_Bolted",
                                "Conn24_bar24_CDown_Bolted", "Conn24_bar24_2CDown_Bolted",
                                "Conn24_bar24_LUp_Welded_CM66", "Conn24_bar24_2LUp_Welded_CM66", "Conn24_bar24_LDown_Welded_CM66", "Conn24_bar24_2LDown_Welded_CM66", "Conn24_bar24_CWeb_Welded_CM66", "Conn24_bar24_2CWeb_Welded_CM66", "Conn24_bar24_LUp_Welded_CM66", "Conn24_bar24_2LUp_Welded_CM66",
                                "Conn24_bar24_LDown_Welded_CM66", "Conn24_bar24_2LDown_Welded_CM66" };
            MemberBitmapCheck(conn24Bar24, memberAssert);
            // Thirty entries: the welded and bolted BarConn24 bar3 ids, then the ten welded names
            // again.
            chordConn24Bar3 = new[] { "BarConn24_bar3_LUp_Welded", "BarConn24_bar3_2LUp_Welded", "BarConn24_bar3_LDown_Welded", "BarConn24_bar3_2LDown_Welded", "BarConn24_bar3_CWeb_Welded", "BarConn24_bar3_2CWeb_Welded", "BarConn24_bar3_CUp_Welded", "BarConn24_bar3_2CUp_Welded",
                                "BarConn24_bar3_CDown_Welded", "BarConn24_bar3_2CDown_Welded","BarConn24_bar3_LUp_Bolted", "BarConn24_bar3_2LUp_Bolted", "BarConn24_bar3_LDown_Bolted", "BarConn24_bar3_2LDown_Bolted", "BarConn24_bar3_CWeb_Bolted", "BarConn24_bar3_2CWeb_Bolted", "BarConn24_bar3_CUp_Bolted", "BarConn24_bar3_2CUp_Bolted",
                                "BarConn24_bar3_CDown_Bolted", "BarConn24_bar3_2CDown_Bolted",  "BarConn24_bar3_LUp_Welded", "BarConn24_bar3_2LUp_Welded", "BarConn24_bar3_LDown_Welded", "BarConn24_bar3_2LDown_Welded", "BarConn24_bar3_CWeb_Welded", "BarConn24_bar3_2CWeb_Welded", "BarConn24_bar3_CUp_Welded", "BarConn24_bar3_2CUp_Welded",
                                "BarConn24_bar3_CDown_Welded", "BarConn24_bar3_2CDown_Welded" };
            MemberBitmapCheck(chordConn24Bar3, memberAssert);
            connectors24Control = new REX.DSteelConnGussBracing.Resources.Dialogs.UsrCtrlChordConnectors();
            // Reuses barConn24Bar13 from the bars24 setup as its third table and passes no angle
            // offsets.
            connectors24Control.SetParameters(this, new REX.DSteelConnGussBracing.Resources.Dialogs.BarsBitmapManager(this, ref chordConn24Bar1, ref conn24Bar4, ref barConn24Bar13, ref conn24Bar2, ref chordConn24Bar3, ref conn24Bar24, REX.DSteelConnGussBracing.DiagSections.diag24, null, null, null, null), REX.DSteelConnGussBracing.DiagSections.diag24);

            // Four identical ids, so whichever index the plate page requests yields the same
            // bitmap. The plate bitmap array below repeats one id three times in the same way.
            plateBars = new[] { "BMP_Bars13", "BMP_Bars13", "BMP_Bars13", "BMP_Bars13" };
            MemberBitmapCheck(fixBitmaps, memberAssert);
            plateControl = new REX.DSteelConnGussComponents.UsrCtrlPlate();
            plateBitmaps = new string[] { "BMP_Plate", "BMP_Plate", "BMP_Plate" };
            // The plate page receives the shared Data object and the resource manager, which it
            // uses to resolve the bitmap ids itself.
            plateControl.SetParameters(this, GetConnectionData(), plateBitmaps, plateBars, REX.DSteelConnGussBracing.Properties.Resources.Manager);
        }

        /// <summary>
        /// Checks the names only when memberAssert is true. It throws on the first id the resource
        /// manager cannot resolve, so a single missing name aborts dialog creation. With the flag
        /// false, it returns before touching the resource manager.
        /// </summary>
        private static void MemberBitmapCheck(string[] memberBitmaps, bool memberAssert) {
            if (!memberAssert) return;

            foreach (string s in memberBitmaps) {
                if (REX.DSteelConnGussBracing.Properties.Resources.Manager.GetObject(s) == null) {
                    throw new Exception("Non existing bitmap id!");
                }
            }
        }

        /// <summary>
        /// Layout setup needs the pages created in OnCreateDialogs. Each page's SetLayout runs
        /// before its visibility is changed and before it is registered with the framework.
        /// </summary>
        public override void OnCreateLayout() {
            base.OnCreateLayout();
            geometryControl.SetLayout();
            bars13Control.SetLayout();
            bars24Control.SetLayout();
            connectors13Control.SetLayout();
            connectors24Control.SetLayout();
            plateControl.SetLayout();

            // Only the geometry page starts visible. OnSetDialogs selects "L1", the geometry
            // layout, so the other pages appear only when their layout is chosen.
            bars13Control.Visible = false; 
            bars24Control.Visible = false;
            connectors13Control.Visible = false;
            connectors24Control.Visible = false;
            plateControl.Visible = false;

            // Removes both print entries, the separator and the menu item, from the extension's
            // user interface.
            UI.HideCommand("ToolStripSeparatorBPrint");
            UI.HideCommand("ToolStripMenuItemPrint");

            // The plain assignment replaces any earlier options, and the next line ORs in bit 1.
            // Swapping the two lines would drop that bit.
            Layout.ConstOptions = 14336;
            Layout.ConstOptions |= 1;
            // Keys "L1" to "L6" and the trailing indices 0 to 5 follow the page order.
            // OnSetDialogs selects a layout by the key "L1", so renaming keys affects that call.
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L1", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Geometry(), 2, geometryControl, null, 0));
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L2", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Bars13(), 2, bars13Control, null, 1));
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L3", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Bars24(), 2, bars24Control, null, 2));
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L4", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Connectors13(), 2, connectors13Control, null, 3));
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L5", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Connectors24(), 2, connectors24Control, null, 4));
            Layout.AddLayout(new REX.Common.REXLayoutItem(REX.Common.REXLayoutItem.LayoutType.Layout, "L6", "", REX.DSteelConnGussBracing.Resources.Strings.Texts.Layout_Plate(), 2, plateControl, null, 5));
        }

        /// <summary>
        /// Base setup runs first, then every page is filled and the geometry layout is selected.
        /// Only under RobotAutomTool is the form moved to the host-supplied location, because
        /// ApplyDialogLocation reads from robotSession.
        /// </summary>
        public override void OnSetDialogs() {
            base.OnSetDialogs();
            RefreshDialogs();
            Layout.SelectLayout("L1");

            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                ApplyDialogLocation();
            }
        }

        /// <summary>
        /// Each page writes its edits back into data in page order. Under RobotAutomTool,
        /// robotSession.Reload() runs afterwards, so it sees the updated data.
        /// </summary>
        public override void OnSetData() {
            base.OnSetData();
            geometryControl.SetData();
            bars13Control.SetData();
            bars24Control.SetData();
            connectors13Control.SetData();
            connectors24Control.SetData();
            plateControl.SetData();
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                robotSession.Reload();
            }
        }

        /// <summary>
        /// Returns whatever RunQuestion yields for the localized caption and question text, letting
        /// the framework ask before running.
        /// </summary>
        public override bool OnCanRun() {
            return RunQuestion(REX.DSteelConnGussBracing.Resources.Strings.Texts.MessageBox_CaptionQuestion(), REX.DSteelConnGussBracing.Resources.Strings.Texts.MessageBox_ErrorQuestion());
        }

        /// <summary>
        /// Under RobotAutomTool, the session is saved with ignoreRefresh raised. This stops a
        /// "RASS:Refresh" sent back by the host during the save from reloading over the data being
        /// written.
        /// </summary>
        public override void OnRun() {
            base.OnRun();
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                if (robotSession != null) {
                    this.ignoreRefresh = true;
                    robotSession.Save();
                    this.ignoreRefresh = false;
                }
            }
        }
       public override void OnShowResults() {
            base.OnShowResults();
        }

        /// <summary>
        /// OK and the enum's default value close at once without consulting the base class. Every
        /// other close type is decided by base.OnCanClose.
        /// </summary>
        public override bool OnCanClose(REX.Common.REXCanCloseType closeType) {
            if (closeType == REX.Common.REXCanCloseType.OK || closeType == default(REX.Common.REXCanCloseType)) {
                  return true;
            }
            return base.OnCanClose(closeType);
        }

        public override void OnClose() {
            base.OnClose();
        }

        public override void OnActivateLayout(REX.Common.REXLayoutItem layoutItem, bool activate) {
            base.OnActivateLayout(layoutItem, activate);
        }

        public override void OnErrorSelected(Autodesk.REX.Common.REXErrorsEventArgs args) {
            base.OnErrorSelected(args);
        }

        /// <summary>
        /// Two keys map to dedicated accessors. Any other key is looked up by name in
        /// TextResources, so the result for an unknown key depends on that lookup.
        /// </summary>
        public override string OnGetText(string key) {
            if (key == "REX_ModuleDescription"){
                return REX.DSteelConnGussBracing.Resources.Strings.Texts.REX_ModuleDescription();
            }
            else if (key == "REX_VersionInfo"){
                return REX.DSteelConnGussBracing.Resources.Strings.Texts.REX_VersionInfo();
            }
            else { 
                return REX.DSteelConnGussBracing.Resources.Strings.Texts.TextResources.GetString(key);
            }
        }

        public override bool Create() {
            return base.Create();
        }

        public override void Setup() {
            base.Setup();
        }

        /// <summary>
        /// Handles two kinds of command. CanRunCommand with the string "UserInterface" returns its
        /// answer directly. Every Command carrying a "RASS:" string triggers a reload or refresh,
        /// and then still falls through to base.Command.
        /// </summary>
        public override object Command(ref Autodesk.REX.Common.REXCommand command) {
            if (command.Command == Autodesk.REX.Common.REXCommandType.CanRunCommand) {
                if ((command.CommandObject.GetType().Equals(typeof(string))) && ((string)command.CommandObject).Equals("UserInterface")) {
                    // Inside the structural host, the user interface may run only in the
                    // "SOLRADEXCreate" and "SOLRADEXModify" contexts. The automation tool allows it only
                    // with an empty run context. Any other product returns null, leaving the
                    // answer undecided instead of true or false.
                    if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotStructural) {
                        if (ExtensionContext.Control.RunContext == "SOLRADEXCreate" || ExtensionContext.Control.RunContext == "SOLRADEXModify") { return true; }
                        else { return false; }
                    }
                    else if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                        if (ExtensionContext.Control.RunContext == "") { return true; }
                        else { return false; }
                    }
                    else {
                        return null;
                    }
                }
            }
            else if (command.Command == Autodesk.REX.Common.REXCommandType.Command)
            {
                // The refresh branch reloads the session, refills every page, then re-reads the
                // form position. ignoreRefresh suppresses only this branch.
                if (!ignoreRefresh && ((string)command.CommandObject == "RASS:Refresh"))
                {
                    robotSession.TryLoad();
                    RefreshDialogs();
                    ApplyDialogLocation();
                }
                else if ((string)command.CommandObject == "RASS:UpdateParams")
                {
                    // Same reload and refill as a refresh, but the form keeps its current
                    // position.
                    robotSession.TryLoad();
                    RefreshDialogs();
                }

                else if ((string)command.CommandObject == "RASS:CodeChanged")
                {
                    // The title is updated before the pages refill, and RefreshDialogs then sets
                    // it again from the same active code.
                    robotSession.TryLoad();
                    UpdateFormTitle();
                    RefreshDialogs();
                }
                else if ((string)command.CommandObject == "RASS:MaterialsChanged")
                {
                    // Refills data.globalParams.availableMaterials in place through a ref argument
                    // from the host application, without reloading the session, then refreshes the
                    // pages so they list the new materials.
                    REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials(ref data.globalParams.availableMaterials, robotSession.ActiveApplication);
                    RefreshDialogs();
                }
                else if ((string)command.CommandObject == "RASS:UnitsChanged")
                {
                    // Unit changes take the same path as a preferences change, including the DFM
                    // bracketing in OnPreferencesChanged.
                    OnPreferencesChanged();
                }
                else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
                {
                    // Only the joint list inside the geometry page is updated; no other page is
                    // refreshed.
                    geometryControl.m_UsrCtrlRobotJointNoName.UpdateJointsNoName();
                }
            }
            // Reached by every command except the CanRunCommand "UserInterface" cases, which
            // return early. The base result becomes the return value.
            return base.Command(ref command);
        }

        public override object Event(ref Autodesk.REX.Common.REXEvent ev) {
            return base.Event(ref ev);
        }

        /// <summary>
        /// Creates the control on first call and returns the same instance afterwards. The control
        /// is constructed with this extension.
        /// </summary>
        public REX.DSteelConnGussBracing.Resources.Dialogs.MainControl GetMainControl() {
            if (object.ReferenceEquals(mainControl, null))
                mainControl = new REX.DSteelConnGussBracing.Resources.Dialogs.MainControl(this);
            return mainControl;
        }

        /// <summary>
        /// Lazy creation like GetMainControl. UpdateFormTitle and ApplyDialogLocation depend on
        /// this having run before they use mainForm.
        /// </summary>
        public override REX.Common.REXExtensionForm GetForm() {
            if (object.ReferenceEquals(mainForm, null))
                mainForm = new REX.DSteelConnGussBracing.Resources.Dialogs.MainForm(this);
            return mainForm;
        }

        /// <summary>
        /// Returns the same instance as GetMainControl, creating it if needed.
        /// </summary>
        public override REX.Common.REXExtensionControl GetControl() {
            return GetMainControl();
        }
        /// <summary>
        /// The base preference handling is bracketed by DFM.BeforeParamsChange and
        /// DFM.AfterParamsChange, and that order must be kept.
        /// </summary>
        public override void OnPreferencesChanged() {
            DFM.BeforeParamsChange();
            base.OnPreferencesChanged();
            DFM.AfterParamsChange();
        }
        /// <summary>
        /// Same object as GetData returns, typed as the concrete Data class so callers can reach
        /// members such as globalParams.
        /// </summary>
        public REX.DSteelConnGuss.Data GetConnectionData() {
            return data;
        }

        /// <summary>
        /// Same object as GetResults returns, under its concrete ResultsStore type.
        /// </summary>
        public ResultsStore GetResultsStore() {
            return results;
        }

        public override REX.Common.REXResults GetResults() {
            return results;
        }

        public override REX.Common.REXData GetData() {
            return data;
        }

        /// <summary>
        /// Every call records the message in the system error list under the id "MyError". At the
        /// Classic level it also shows a modal box parented to the host window, captioned with the
        /// module description. It then sets ShowErrorsDialog to false for the extension context.
        /// </summary>
        public void ShowError(string message, Autodesk.REX.Common.REXErrorLevel level) {
            this.System.SystemBase.Errors.AddError("MyError", message, null, level);
            if (level == Autodesk.REX.Common.REXErrorLevel.Classic) {
                global::System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), message, REX.DSteelConnGussBracing.Resources.Strings.Texts.REX_ModuleDescription(), global::System.Windows.Forms.MessageBoxButtons.OK);
                ExtensionContext.Control.ShowErrorsDialog = false;
            }
        }

        /// <summary>
        /// Changes the title only under RobotAutomTool. The title is built as the localized module
        /// name, then " - ", then the session's active code, so a name "N" with code "C" gives "N -
        /// C".
        /// </summary>
        void UpdateFormTitle() {
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RobotAutomTool) {
                mainForm.Text = REX.DSteelConnGussBracing.Resources.Strings.Texts.ROBOT_GussBracing();
                mainForm.Text += " - ";
                mainForm.Text += robotSession.GetActiveCode2();
            }
        }
        /// <summary>
        /// RobotLayout.DialogLocation reads the session's application and updates
        /// data.globalParams.Location through a ref argument. The form is then placed at that
        /// stored X and Y, so the position is kept in the shared data as well as on the form.
        /// </summary>
        public void ApplyDialogLocation() {
            REX.Common.Robot.Layout.RobotLayout.DialogLocation(robotSession.ActiveApplication, ref data.globalParams.Location, false);
            mainForm.Location = new global::System.Drawing.Point(data.globalParams.Location.X, data.globalParams.Location.Y);
        }
    }
}
