/*
 * Drives a column-base steel connection inside the REX extension framework by forwarding each
 * lifecycle callback both to a set of page controls and to a factory chosen per host context in
 * InitFactory. Page controls are built in OnCreateDialogs, registered as layout pages in
 * OnCreateLayout, and then pushed to with SetDialog or asked for SetData as the framework calls
 * OnSetDialogs, OnSetData, OnDataSave and OnRegionalSettingsChanged. The main form and main
 * control are created lazily and must exist before the dialog and title code touches them. Several
 * steps branch on the product interface type and on the joint code, which picks one of three
 * code-parameter pages.
 */
using System;
using System.Resources;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.API.Steel;
using REX.Common;
using REX.Common.Steel.Connections;
using REX.DSteelConnColumnB;
using REX.DSteelConnColumnB.Resources.Dialogs;
using REX.DSteelConnColumnB.Resources.Strings;
using ColumnDialogs;
using PlatesDialog;
using ColumnStiffeners;
using AngleBaseControls;
using ColumnBaseAnchorage;
using SteelConnectionWelds;
using WedgeDialogs;
using BearingUi;
using SteelConnectionFoundation;
using SteelColumnCodeParams;
using RobotIntegration;
using ColumnBasePlate;
namespace ColumnBaseJoint
{
    internal sealed class ColumnBaseExtension : ConnectionExtension<Data, ColumnBaseExtension>
    {
        /// <summary>
        /// Created once in the constructor and handed out unchanged by both Results and GetResults.
        /// </summary>
        private ColumnResults results;
        /// <summary>
        /// Created on the first GetForm call; UpdateTitleAndDialogs and SetAllDialogs write its
        /// title, so GetForm has to run before them.
        /// </summary>
        private MainForm mainForm;
        private MainControl mainControl;
        /// <summary>
        /// The page controls from here down are null until OnCreateDialogs runs, so every method
        /// that calls into them depends on that callback having run first.
        /// </summary>
        private ColumnDialog columnDialog;
        private PlatesControl endPlate;
        private StiffenersControl stiffeners;
        private AngleBaseControl angles;
        private AnchorageControl anchorage;
        private WeldsControl welds;
        private WedgeControl wedge;
        private BearingControl bearing;
        private FoundationControl foot;
        /// <summary>
        /// CreateCodeParams sets at most one of these three per call, based on CodeNumber; the
        /// other two stay null and are skipped by the null checks in the code-parameter methods.
        /// </summary>
        private ColumnCodeParamsControl codeParams;
        private UsrCtrlCodeParamsPN90 codeParamsPN90;
        private UsrCtrlCodeParamsCM66 codeParamsCM66;

        public ColumnBaseExtension(REXApplication App) : base(App)
        {
            results = new ColumnResults(this);
        }

        /// <summary>
        /// Compares the product type of the running context with a fixed enum value; many branches
        /// below do extra work only when this is false.
        /// </summary>
        public bool IsInterfaceType4
        {
            get { return (REXInterfaceType)4 == ThisApplication.Context2.Product.Type; }
        }

        public bool IsInterfaceType1
        {
            get { return (REXInterfaceType)1 == ThisApplication.Context2.Product.Type; }
        }

        public bool IsInterfaceType7
        {
            get { return (REXInterfaceType)7 == ThisApplication.Context2.Product.Type; }
        }

        /// <summary>
        /// Casts the Robot-side factory; UpdateTitleAndDialogs reads the joint kind and active code
        /// through it.
        /// </summary>
        public ColumnBaseConnection RobotFactoryAccess
        {
            get { return (ColumnBaseConnection)Factory_Robot; }
        }

        public ColumnBasePlateFactory RevitFactoryAccess
        {
            get { return (ColumnBasePlateFactory)Factory_Revit; }
        }

        public ColumnDialog Column
        {
            get { return columnDialog; }
        }

        public PlatesControl EndPlate
        {
            get { return endPlate; }
        }

        public StiffenersControl Stiffeners
        {
            get { return stiffeners; }
        }

        public AngleBaseControl Angles
        {
            get { return angles; }
        }

        public BearingControl Bearing
        {
            get { return bearing; }
        }

        public WeldsControl Welds
        {
            get { return welds; }
        }

        public WedgeControl Wedge
        {
            get { return wedge; }
        }

        public FoundationControl Foot
        {
            get { return foot; }
        }

        public AnchorageControl Anchorage
        {
            get { return anchorage; }
        }

        public ColumnResults Results
        {
            get { return results; }
        }

        /// <summary>
        /// Five controls always get SetDialog; the other four and the form title are updated only
        /// when the interface type is not 4, and UpdateTitleAndDialogs then runs in both cases.
        /// </summary>
        public void SetAllDialogs()
        {
            endPlate.SetDialog();
            stiffeners.SetDialog();
            angles.SetDialog();
            wedge.SetDialog();
            bearing.SetDialog();
            if (!IsInterfaceType4)
            {
                columnDialog.SetDialog();
                anchorage.SetDialog();
                welds.SetDialog();
                foot.SetDialog();
                mainForm.Text = Texts.RexModuleDescription();
            }
            // This repeats SetDialog on the column, anchorage, welds and foot controls and
            // overwrites the title set just above, unless the code number is UNKNOWN.
            UpdateTitleAndDialogs();
        }

        /// <summary>
        /// Outside interface type 4 the factory's own handled flag is what the caller sees, and the
        /// method reports true whatever the factory did; otherwise the base class decides.
        /// </summary>
        public override bool OnClear(out bool handled)
        {
            if (!IsInterfaceType4)
            {
                // Assigned only so the out parameter is set before the call; the factory's OnClear
                // overwrites it.
                handled = true;
                CurrentFactory.OnClear(out handled);
                return true;
            }
            return base.OnClear(out handled);
        }

        /// <summary>
        /// The base class creates first, then the active factory gets its own OnCreate.
        /// </summary>
        public override void OnCreate()
        {
            base.OnCreate();
            CurrentFactory.OnCreate();
        }

        /// <summary>
        /// mainControl is used without a null check, so GetControl or GetMainControl must already
        /// have created it.
        /// </summary>
        public override void OnCreateDialogs()
        {
            base.OnCreateDialogs();
            mainControl.SetImageList();
            columnDialog = new ColumnDialog(this);
            endPlate = new PlatesControl(this);
            stiffeners = new StiffenersControl(this);
            angles = new AngleBaseControl(this);
            anchorage = new AnchorageControl(this);
            wedge = new WedgeControl(this);
            welds = new WeldsControl(this);
            bearing = new BearingControl(this);
            foot = new FoundationControl(this);
            // Only the code-parameter page matching the current CodeNumber is built here.
            CreateCodeParams();
        }

        /// <summary>
        /// The child controls prepare their own layouts before the page list is built, so each page
        /// already has its layout when it is registered.
        /// </summary>
        public override void OnCreateLayout()
        {
            base.OnCreateLayout();
            stiffeners.OpenStiffenerDialog();
            angles.SetLayout();
            anchorage.SetLayout();
            wedge.SetLayout();
            welds.SetLayout();
            bearing.SetLayout();
            base.OnCreateDialogs();
            UI.HideCommand("ToolStripSeparatorBPrint");
            UI.HideCommand("ToolStripMenuItemPrint");
            // Layout option flags are first replaced, then extended by OR; the later OR for
            // non-type-4 products adds to this set rather than resetting it.
            Layout.ConstOptions = 14336L;
            Layout.ConstOptions |= 1L;
            // Pages are registered with order indices 0 through 8; the code-parameter page added
            // later uses index 9, so it sorts last.
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Column", "", Texts.LayoutColumn(), 2L, columnDialog, null, 0));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "EndPlate", "", Texts.LayoutEndPlate(), 2L, endPlate, null, 1));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Stiffeners", "", Texts.LayoutStiffeners(), 2L, stiffeners, null, 2));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Angles", "", Texts.LayoutAngles(), 2L, angles, null, 3));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Anchorage", "", Texts.LayoutAnchorage(), 2L, anchorage, null, 4));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Wedge", "", Texts.LayoutWedge(), 2L, wedge, null, 5));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Bearning", "", Texts.LayoutBearning(), 2L, bearing, null, 6));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Welds", "", Texts.LayoutWelds(), 2L, welds, null, 7));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Foot", "", Texts.LayoutFoot(), 2L, foot, null, 8));
            // The factory may adjust the page list after the nine standard pages exist.
            CurrentFactory.OnCreateLayout();
            if (!IsInterfaceType4)
            {
                UI.HideCommand("toolStripSeparator7");
                UI.HideCommand("MenuItemPrint");
                UI.HideCommand("MenuItemCalculations");
                Layout.ConstOptions |= 49216L;
                ExtensionContext.Control.RegionalSettingsSupport = true;
                // For non-type-4 products the Foot page is dropped, though the foot control still
                // exists and is still sent SetData and SetDialog elsewhere.
                Layout.RemoveLayout("Foot");
                if (ThisData.Global.columnBaseType == Data.ColumnBaseType.PINNED)
                {
                    // For a pinned base the Bearing page is shown only if the data says a bearing
                    // exists; for other base types its visibility is left as is.
                    Layout.GetItem("Bearning").Visible = ThisData.Bearing.Exists;
                }
            }
            ApplyCodeParamsLayout();
        }

        /// <summary>
        /// After dialogs are filled, the Column page is selected so each refresh starts on the
        /// first page, and the factory runs last.
        /// </summary>
        public override void OnSetDialogs()
        {
            base.OnSetDialogs();
            SetAllDialogs();
            Layout.SelectLayout("Column");
            CurrentFactory.OnSetDialogs();
        }

        public override void OnSetData()
        {
            base.OnSetData();
            // During a clear operation on non-type-4 products none of the controls' SetData
            // methods run, and neither does the factory's.
            if (!IsInterfaceType4 && ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationClear)
            {
                return;
            }
            columnDialog.SetData();
            endPlate.SetData();
            stiffeners.SetData();
            angles.SetData();
            anchorage.SetData();
            wedge.SetData();
            welds.SetData();
            bearing.SetData();
            // The foot control takes part here in every product type, even where its page was
            // removed from the layout.
            foot.SetData();
            ApplyCodeParamsData();
            CurrentFactory.OnSetData();
        }

        /// <summary>
        /// Whether the run goes ahead is left to a yes/no question built from the two localized
        /// texts.
        /// </summary>
        public override bool OnCanRun()
        {
            return this.RunQuestion(Texts.MessageBoxCaptionQuestion(), Texts.MessageBoxErrorQuestion());
        }

        public override void OnRun()
        {
            base.OnRun();
            CurrentFactory.OnRun();
        }

        public override void OnShowResults()
        {
            base.OnShowResults();
        }

        /// <summary>
        /// OK and Close are accepted at once without asking the base class; every other close type
        /// is passed on to it.
        /// </summary>
        public override bool OnCanClose(REXCanCloseType closeType)
        {
            if (REXCanCloseType.OK == closeType || closeType == REXCanCloseType.Close)
            {
                return true;
            }
            return base.OnCanClose(closeType);
        }

        public override void OnClose()
        {
            base.OnClose();
        }

        public override void OnActivateLayout(REXLayoutItem layoutItem, bool activated)
        {
            base.OnActivateLayout(layoutItem, activated);
        }

        public override void OnErrorSelected(REXErrorsEventArgs args)
        {
            base.OnErrorSelected(args);
        }

        /// <summary>
        /// Two keys are answered by dedicated text methods; any other name goes through the
        /// resource manager, which returns null for a name it lacks.
        /// </summary>
        public override string OnGetText(string name)
        {
            if (name == "REX_ModuleDescription")
            {
                return Texts.RexModuleDescription();
            }
            if (name == "REX_VersionInfo")
            {
                return Texts.RexVersionInfo();
            }
            return Texts.Manager.GetString(name);
        }

        /// <summary>
        /// The data in use is kept in ThisDataBufor and replaced by a fresh default object, so the
        /// base load fills that new object rather than the current one.
        /// </summary>
        public override bool OnDataLoad()
        {
            ThisDataBufor = ThisData;
            ThisData = new Data(this);
            ((REXExtensionData)ThisData).SetDefaults();
            return base.OnDataLoad();
        }

        public override void OnDataLoaded(bool loaded)
        {
            // The loaded data is adopted into the earlier object only if it was read and its
            // geometry fits the buffered data; otherwise ThisData stays the freshly loaded or
            // defaulted object.
            if (loaded && ThisData.IfGeometryFit(ThisDataBufor))
            {
                // The buffered object takes its parameters from the loaded one and becomes current
                // again, and the dialogs are refreshed to show it.
                ThisDataBufor.ActualizeParameters(ThisData);
                ThisData = ThisDataBufor;
                OnSetDialogs();
            }
        }

        public override bool OnDataSave()
        {
            // For non-type-4 products the controls' SetData runs first, so the saved data reflects
            // what is on screen.
            if (!IsInterfaceType4)
            {
                OnSetData();
            }
            return base.OnDataSave();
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
        /// The factory gets the first chance at every command; only a null result lets this class
        /// or the base class handle it.
        /// </summary>
        public override object OnCommand(ref REXCommand command)
        {
            object result = CurrentFactory.OnCommand(ref command);
            if (result == null)
            {
                // A command of type 8 whose object is the string "APIInterface" is answered with
                // this extension object itself.
                if (command.Command == (REXCommandType)8 && command.CommandObject.GetType().Equals(typeof(string)) && (string)command.CommandObject == "APIInterface")
                {
                    return this;
                }
                return base.OnCommand(ref command);
            }
            return result;
        }

        public override object Event(ref REXEvent extensionEvent)
        {
            return base.Event(ref extensionEvent);
        }

        /// <summary>
        /// Created lazily and kept, so GetControl and OnCreateDialogs share one instance.
        /// </summary>
        public MainControl GetMainControl()
        {
            if (mainControl == null)
            {
                mainControl = new MainControl(this);
            }
            return mainControl;
        }

        public override REXExtensionForm GetForm()
        {
            if (mainForm == null)
            {
                mainForm = new MainForm(this);
            }
            return mainForm;
        }

        public override REXExtensionControl GetControl()
        {
            return GetMainControl();
        }

        /// <summary>
        /// The base preference handling is wrapped between DFM's before and after calls, so any
        /// exception from the base call skips AfterParamsChange.
        /// </summary>
        public override void OnPreferencesChanged()
        {
            DFM.BeforeParamsChange();
            base.OnPreferencesChanged();
            DFM.AfterParamsChange();
        }

        /// <summary>
        /// On non-type-4 products the factory reacts first, then seven controls each get SetData
        /// followed by SetDialog; welds and foot are not part of this sequence.
        /// </summary>
        public override void OnRegionalSettingsChanged()
        {
            if (!IsInterfaceType4)
            {
                CurrentFactory.OnRegionalSettingsChanged();
                bearing.SetData();
                bearing.SetDialog();
                columnDialog.SetData();
                columnDialog.SetDialog();
                stiffeners.SetData();
                stiffeners.SetDialog();
                endPlate.SetData();
                endPlate.SetDialog();
                anchorage.SetData();
                anchorage.SetDialog();
                angles.SetData();
                angles.SetDialog();
                wedge.SetData();
                wedge.SetDialog();
            }
        }

        public override REXResults GetResults()
        {
            return results;
        }

        public override REXData GetData()
        {
            return ThisData;
        }

        /// <summary>
        /// Every message is recorded in the error list under the fixed key "MyError"; level 4 also
        /// shows a modal box over the extension window.
        /// </summary>
        public void ShowError(string message, REXErrorLevel level)
        {
            base.System.SystemBase.Errors.AddError("MyError", message, null, level);
            if (level == (REXErrorLevel)4)
            {
                MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), message, Texts.RexModuleDescription(), MessageBoxButtons.OK);
                // Since the message box has already been shown, the framework's own errors dialog
                // is turned off.
                ExtensionContext.Control.ShowErrorsDialog = false;
            }
        }

        /// <summary>
        /// The three base pages always refresh their layout; the code-parameter page is rebuilt
        /// only when the code number is known.
        /// </summary>
        public void ApplyCodeParamsLayout()
        {
            columnDialog.SetLayout();
            endPlate.SetLayout();
            foot.SetLayout();
            if (CodeNumber == JointCodeNumber.UNKNOWN)
            {
                return;
            }
            // The selected page name is saved before the page list is changed, so the user stays
            // on the same page after Setup.
            REXLayoutItem current = Layout.Current;
            string currentName = "";
            if (current != null)
            {
                currentName = current.Name;
            }
            // Any existing CodeParams page is removed first, so repeated calls never register it
            // twice.
            if (Layout.GetItem("CodeParams") != null)
            {
                Layout.RemoveLayout("CodeParams");
            }
            // The switch reads ThisData.Global.code, while the controls were created from
            // CodeNumber; if the two disagree, the matching control is null and only Layout.Update
            // runs. For example, a code of EURO2004_POL with no codeParams control leaves the page
            // absent.
            switch (ThisData.Global.code)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    if (codeParams != null)
                    {
                        codeParams.SetLayout();
                        Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "CodeParams", "", Texts.LayoutCodeParams(), 2L, codeParams, null, 9));
                        Layout.Setup();
                        // An empty saved name means no page was selected, so no selection is
                        // restored.
                        if (currentName.Length > 0)
                        {
                            Layout.SelectLayout(currentName);
                        }
                    }
                    else
                    {
                        Layout.Update();
                    }
                    break;
                // EURO and CM66 share the CM66 page, in the same way that the three EURO2004
                // variants share codeParams.
                case JointCodeNumber.EURO:
                case JointCodeNumber.CM66:
                    if (codeParamsCM66 != null)
                    {
                        codeParamsCM66.SetLayout();
                        Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "CodeParams", "", Texts.LayoutCodeParams(), 2L, codeParamsCM66, null, 9));
                        Layout.Setup();
                        if (currentName.Length > 0)
                        {
                            Layout.SelectLayout(currentName);
                        }
                    }
                    else
                    {
                        Layout.Update();
                    }
                    break;
                case JointCodeNumber.PN03200:
                    if (codeParamsPN90 != null)
                    {
                        codeParamsPN90.SetLayout();
                        Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "CodeParams", "", Texts.LayoutCodeParams(), 2L, codeParamsPN90, null, 9));
                        Layout.Setup();
                        if (currentName.Length > 0)
                        {
                            Layout.SelectLayout(currentName);
                        }
                    }
                    else
                    {
                        Layout.Update();
                    }
                    break;
            }
        }

        /// <summary>
        /// Codes not listed, including UNKNOWN, create no page, and nothing is cleared, so a
        /// control built earlier stays in its field.
        /// </summary>
        public void CreateCodeParams()
        {
            switch (CodeNumber)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    codeParams = new ColumnCodeParamsControl(this);
                    break;
                case JointCodeNumber.EURO:
                case JointCodeNumber.CM66:
                    codeParamsCM66 = new UsrCtrlCodeParamsCM66(this);
                    break;
                case JointCodeNumber.PN03200:
                    codeParamsPN90 = new UsrCtrlCodeParamsPN90(this);
                    break;
            }
        }

        /// <summary>
        /// The title is rebuilt from scratch: joint kind 0 picks the pinned text, any other value
        /// the fixed text, then " - " and the Robot factory's active code are appended.
        /// </summary>
        public void UpdateTitleAndDialogs()
        {
            if (CodeNumber == JointCodeNumber.UNKNOWN)
            {
                return;
            }
            if ((int)RobotFactoryAccess.GetJointKind() == 0)
            {
                mainForm.Text = Texts.RobotColumnBPinned();
            }
            else
            {
                mainForm.Text = Texts.RobotColumnBFixed();
            }
            mainForm.Text += " - ";
            mainForm.Text += RobotFactoryAccess.GetActiveCode2();
            // These four controls get SetDialog again here even when SetAllDialogs already updated
            // them.
            columnDialog.SetDialog();
            anchorage.SetDialog();
            welds.SetDialog();
            foot.SetDialog();
            switch (ThisData.Global.code)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    if (codeParams != null)
                    {
                        codeParams.SetDialog();
                    }
                    break;
                case JointCodeNumber.EURO:
                case JointCodeNumber.CM66:
                    if (codeParamsCM66 != null)
                    {
                        codeParamsCM66.SetDialog();
                    }
                    break;
                case JointCodeNumber.PN03200:
                    if (codeParamsPN90 != null)
                    {
                        codeParamsPN90.SetDialog();
                    }
                    break;
            }
        }

        /// <summary>
        /// Only the page that matches both the stored code and an existing control gets SetData;
        /// the UNKNOWN check guards the whole step.
        /// </summary>
        public void ApplyCodeParamsData()
        {
            if (CodeNumber == JointCodeNumber.UNKNOWN)
            {
                return;
            }
            switch (ThisData.Global.code)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    if (codeParams != null)
                    {
                        codeParams.SetData();
                    }
                    break;
                case JointCodeNumber.EURO:
                case JointCodeNumber.CM66:
                    if (codeParamsCM66 != null)
                    {
                        codeParamsCM66.SetData();
                    }
                    break;
                case JointCodeNumber.PN03200:
                    if (codeParamsPN90 != null)
                    {
                        codeParamsPN90.SetData();
                    }
                    break;
            }
        }

        /// <summary>
        /// The Revit context gets the base-plate factory and Robot gets the column-base connection;
        /// any other context gets null.
        /// </summary>
        public override REXConnectionBaseFactory<Data, ColumnBaseExtension> InitFactory(ESteelConnectionContext context)
        {
            switch (context)
            {
                case ESteelConnectionContext.Revit:
                    return new ColumnBasePlateFactory(this);
                case ESteelConnectionContext.Robot:
                    return new ColumnBaseConnection(this);
                default:
                    return null;
            }
        }

        /// <summary>
        /// A new Data object is created bound to this extension; OnDataLoad does the same by hand
        /// and then applies defaults.
        /// </summary>
        public override Data CreateEmptyData()
        {
            return new Data(this);
        }
    }
}
