/*
 * Hosts a steel beam-to-column connection module in the REX framework by overriding its lifecycle
 * callbacks and passing most of them on to CurrentFactory, the factory InitFactory picks from the
 * connection context. OnCreateDialogs builds the tab controls and OnCreateLayout registers them as
 * tabs L1–L6. CreateJointPanels and AddJointLayout then add an L7 tab for the design code in
 * CodeNumber. Data moves between ThisData and the controls through their SetData and SetDialog
 * methods, called from OnSetData and UpdateDialogs. Loading swaps ThisData with ThisDataBufor so
 * the previous data can be kept or restored.
 */
namespace ExtensionAccessor
{
    using REX.DSteelConnB2CEP.Resources.Strings;
    using System;
    using System.Text;
    using REX.Common;
    using Autodesk.REX.Common;
    using System.Windows.Forms;
    using REX.API.Steel;
    using REX.Common.Steel.Connections;
    using REX.DSteelConnB2CEP;
    using ComponentTree;
    using Dialogs = REX.DSteelConnB2CEP.Resources.Dialogs;

    /// <summary>
    /// The control fields stay null until OnCreateDialogs runs (or CreateJointPanels, for the code
    /// controls), so any method that touches them needs that step first.
    /// </summary>
    internal sealed class SteelConnectionExtension : ConnectionExtension<Data, SteelConnectionExtension>
	{
		/// <summary>
		/// Built once in the constructor; GetResults and GetResultsStore both return this same
		/// object.
		/// </summary>
		ResultsStorage.ResultsStore resultsStore;
		/// <summary>
		/// mainForm and mainControl are created lazily by GetForm and GetMainControl, then reused.
		/// </summary>
		Dialogs.MainForm mainForm;
		Dialogs.MainControl mainControl;
        public JointGeometryDialogs.KneeGeometryControl GeneralControl;
        Connections.Brackets.BracketsControl bracketsControl;
        BoltConnection.Controls.BoltsControl boltsControl;
        ConnectionPlates.PlatesControl platesControl;
        StiffenersUi.StiffenersControl stiffenersControl;
        SteelConnection.Welds.UserControlWelds weldsControl;
        /// <summary>
        /// Code-parameter controls. CreateJointPanels creates only the one for the current code
        /// family, and a control once created is kept even if the code changes.
        /// </summary>
        SteelConnectionEC32Ui.CodeParamsEC32Control ec32Control;
        SteelConnections.CodeParamsCM66.CodeParamsCM66Control cm66Control;
        ConnectionParamsUi.PN90ParamsControl pn90Control;
        SteelConnectionStiffeners.StiffenerDetailsControl stiffenerDetailsControl;

        public SteelConnectionExtension(REXApplication App)
            : base(App)
        {
            this.resultsStore = new ResultsStorage.ResultsStore(this);
        }

        public JointGeometryDialogs.KneeGeometryControl GetGeneral()
        {
            return this.GeneralControl;
        }

        public ConnectionPlates.PlatesControl GetPlatesControl()
        {
            return this.platesControl;
        }

        public Connections.Brackets.BracketsControl GetBracketsControl()
        {
            return this.bracketsControl;
        }

        public StiffenersUi.StiffenersControl GetStiffenersControl()
        {
            return this.stiffenersControl;
        }

        public SteelConnection.Welds.UserControlWelds GetWeldsControl()
        {
            return this.weldsControl;
        }

        public BoltConnection.Controls.BoltsControl GetBoltsControl()
        {
            return this.boltsControl;
        }

        public SteelConnectionStiffeners.StiffenerDetailsControl GetStiffenerDetailsControl()
        {
            return this.stiffenerDetailsControl;
        }

        public override bool OnClear(out bool implemented)
        {
            // The factory gets the first chance. When it reports implemented, this method returns
            // true whatever result the factory gave, and base.OnClear is skipped.
            this.CurrentFactory.OnClear(out implemented);
            if (implemented)
            {
                return true;
            }
            return base.OnClear(out implemented);
        }
        public override void OnCreate()
        {
            base.OnCreate();
            this.CurrentFactory.OnCreate();
        }

        public override void OnCreateDialogs()
        {
            base.OnCreateDialogs();
            // mainControl is used directly here, so GetMainControl (directly or through
            // GetControl) must already have created it, or this call fails on a null reference.
            this.mainControl.SetImageList();
            this.GeneralControl = new JointGeometryDialogs.KneeGeometryControl(this);
            this.bracketsControl = new Connections.Brackets.BracketsControl(this);
            this.boltsControl = new BoltConnection.Controls.BoltsControl(this);
            this.platesControl = new ConnectionPlates.PlatesControl(this);
            this.stiffenersControl = new StiffenersUi.StiffenersControl(this);
            this.weldsControl = new SteelConnection.Welds.UserControlWelds(this);
            this.stiffenerDetailsControl = new SteelConnectionStiffeners.StiffenerDetailsControl(this);
            // Creates the code-parameter control for the current CodeNumber, if there is one, so
            // AddJointLayout can find it later in OnCreateLayout.
            this.CreateJointPanels();
            return;
        }

        public override void OnCreateLayout()
        {
            base.OnCreateLayout();
            // Uses the controls built in OnCreateDialogs, which must therefore run first.
            // stiffenerDetailsControl gets no SetLayout and no tab here.
            this.GeneralControl.SetLayout();
            this.bracketsControl.SetLayout();
            this.boltsControl.SetLayout();
            this.platesControl.SetLayout();
            this.stiffenersControl.SetLayout();
            this.weldsControl.SetLayout();
            // Every tab except the general one starts hidden.
            this.bracketsControl.Visible = false;
            this.boltsControl.Visible = false;
            this.platesControl.Visible = false;
            this.stiffenersControl.Visible = false;
            this.weldsControl.Visible = false;
            // The next line ORs in 1, so ConstOptions ends as 14337.
            base.Layout.ConstOptions = 14336;
            base.Layout.ConstOptions = base.Layout.ConstOptions | 1;
            this.CurrentFactory.OnCreateLayout();
            // The last argument runs 0–6 in step with the number in the tab name, not with the
            // order of these calls: L4 is added before L2 but carries 3.
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", String.Empty, Texts.GeneralTitle(), 2, this.GeneralControl, null, 0));
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L4", String.Empty, Texts.PlatesTitle(), 2, this.platesControl, null, 3));
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L2", String.Empty, Texts.BracketsTitle(), 2, this.bracketsControl, null, 1));
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L3", String.Empty, Texts.BoltsTitle(), 2, this.boltsControl, null, 2));
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L5", String.Empty, Texts.StiffenersTitle(), 2, this.stiffenersControl, null, 4));
            base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L6", String.Empty, Texts.WeldsTitle(), 2, this.weldsControl, null, 5));
            // Adds the L7 code-parameter tab with the control CreateJointPanels made during
            // OnCreateDialogs.
            this.AddJointLayout();
            return;
        }

        public override void OnSetDialogs()
        {
            base.OnSetDialogs();
            // Every control and the form title are filled from data before tab L1 is selected and
            // the factory runs its own step.
            this.UpdateDialogs();
            base.Layout.SelectLayout("L1");
            this.CurrentFactory.OnSetDialogs();
            return;
        }

        public override void OnSetData()
        {
            base.OnSetData();
            // During a clear operation no control's SetData runs, and the factory's OnSetData is
            // skipped too.
            if (base.ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationClear)
            {
                return;
            }
            // This list adds stiffenerDetailsControl, which OnCreateLayout leaves out. The
            // code-parameter control is not included here; SetJointData covers it.
            this.GeneralControl.SetData();
            this.bracketsControl.SetData();
            this.boltsControl.SetData();
            this.platesControl.SetData();
            this.stiffenersControl.SetData();
            this.stiffenerDetailsControl.SetData();
            this.weldsControl.SetData();
            this.CurrentFactory.OnSetData();
            return;
        }

        public override bool OnCanRun()
        {
            return base.RunQuestion(Texts.RunQuestionCaption(), Texts.RunQuestionText());
        }

        public override void OnRun()
        {
            base.OnRun();
            this.CurrentFactory.OnRun();
            return;
        }

        public override void OnShowResults()
        {
            base.OnShowResults();
            return;
        }

        public override bool OnCanClose(REXCanCloseType closeType)
        {
            // OK and Close are always accepted; any other close type is left to the base class.
            if (REXCanCloseType.OK == closeType || closeType == REXCanCloseType.Close)
            {
                return true;
            }
            return base.OnCanClose(closeType);
        }

        public override void OnClose()
        {
            base.OnClose();
            return;
        }

        public override void OnActivateLayout(REXLayoutItem item, bool activate)
        {
            base.OnActivateLayout(item, activate);
            return;
        }

        public override void OnErrorSelected(REXErrorsEventArgs args)
        {
            base.OnErrorSelected(args);
            return;
        }

        public override string OnGetText(string key)
        {
            var text = "";
            // Two keys get dedicated texts and every other key is looked up in the resource
            // strings. ResourceManager.GetString returns null for a key it does not hold, so this
            // method can return null.
            if (key == "REX_ModuleDescription")
            {
                text = Texts.ModuleCaption();
            }
            else
            {
                if (key == "REX_VersionInfo")
                {
                    text = Texts.VersionInfo();
                }
                else
                {
                    text = Texts.ResourceManager.GetString(key);
                }
            }
            return text;
        }

        public override bool Create()
        {
            return base.Create();
        }

        public override void Setup()
        {
            base.Setup();
            return;
        }

        public override object OnCommand(ref REXCommand command)
        {
            // The factory answers first, and only a null answer falls through. A GetAPIInterface
            // command whose CommandObject is the string "APIInterface" then returns this extension
            // itself; anything else goes to base.OnCommand.
            object factoryAnswer = base.CurrentFactory.OnCommand(ref command);
            return factoryAnswer != null ? factoryAnswer : (command.Command == REXCommandType.GetAPIInterface && command.CommandObject.GetType().Equals(typeof(string)) && (string)command.CommandObject == "APIInterface" ? this : base.OnCommand(ref command));
        }

        public override object Event(ref REXEvent rexEvent)
        {
            return base.Event(ref rexEvent);
        }

        public Dialogs.MainControl GetMainControl()
        {
            // Created on first request and then reused; GetControl returns the same instance.
            if (object.ReferenceEquals(this.mainControl, null))
            {
                this.mainControl = new Dialogs.MainControl(this);
            }
            return this.mainControl;
        }

        public override REXExtensionForm GetForm()
        {
            if (object.ReferenceEquals(this.mainForm, null))
            {
                this.mainForm = new Dialogs.MainForm(this);
            }
            return this.mainForm;
        }

        public override REXExtensionControl GetControl()
        {
            return this.GetMainControl();
        }

        public override void OnPreferencesChanged()
        {
            // The base preference handling runs between BeforeParamsChange and AfterParamsChange
            // on base.DFM.
            base.DFM.BeforeParamsChange();
            base.OnPreferencesChanged();
            base.DFM.AfterParamsChange();
            return;
        }

        public override void OnRegionalSettingsChanged()
        {
            // Regional settings changes go only to the factory; the base handler is not called.
            base.CurrentFactory.OnRegionalSettingsChanged();
            return;
        }
        internal ResultsStorage.ResultsStore GetResultsStore()
        {
            return this.resultsStore;
        }

        public override REXResults GetResults()
        {
            return this.resultsStore;
        }

        public override REXData GetData()
        {
            return base.ThisData;
        }

        public override bool OnDataLoad()
        {
            // The current data is parked in ThisDataBufor and ThisData is replaced by a
            // default-filled object, so the base load writes into a fresh instance. OnDataLoaded
            // then decides which of the two stays.
            base.ThisDataBufor = base.ThisData;
            base.ThisData = new Data(this);
            base.ThisData.SetDefaults();
            return base.OnDataLoad();
        }

        public override void OnDataLoaded(bool loaded)
        {
            // When the load succeeded and the loaded geometry fits, the buffered object takes over
            // the loaded parameters. The same data object as before the load then stays current,
            // and the dialogs are refreshed from it.
            if (loaded && base.ThisData.IfGeometryFit(base.ThisDataBufor))
            {
                base.ThisDataBufor.ActualizeParameters(base.ThisData);
                base.ThisData = base.ThisDataBufor;
                this.UpdateDialogs();
            }
            else
            {
                // A failed load and a geometry mismatch both land here: the loaded data is
                // dropped, the previous data is restored, and the not-fitting message is shown in
                // either case.
                base.ThisData = base.ThisDataBufor;
                MessageBox.Show(this.GetWindowForParent(), Texts.LoadedDataNotFitting(), Texts.ModuleCaption());
            }
            base.OnDataLoaded(loaded);
            return;
        }

        public override bool OnDataSave()
        {
            // Runs OnSetData first, so every control's SetData and the factory's OnSetData run
            // before the base save.
            this.OnSetData();
            return base.OnDataSave();
        }

        public override void OnDataSaved(bool saved)
        {
            base.OnDataSaved(saved);
            return;
        }

        public void ReportError(string message, REXErrorLevel level)
        {
            // Every call records the message under the id "MyError". Only a level equal to
            // (REXErrorLevel)4 also shows a message box and sets ShowErrorsDialog to false.
            base.System.SystemBase.Errors.AddError("MyError", message, null, level);
            if (level == (REXErrorLevel)4)
            {
                MessageBox.Show(base.ThisApplication.GetExtension().GetWindowForParent(), message, Texts.ModuleCaption(), MessageBoxButtons.OK);
                base.ExtensionContext.Control.ShowErrorsDialog = false;
            }
            return;
        }

        public void UpdateDialogs()
        {
            // Each tab control's SetDialog runs before UpdateFormTitle. That method in turn
            // refreshes the code-parameter control and adjusts the plates, stiffeners and bolts
            // tabs for CodeNumber.
            this.GeneralControl.SetDialog();
            this.bracketsControl.SetDialog();
            this.boltsControl.SetDialog();
            this.platesControl.SetDialog();
            this.stiffenersControl.SetDialog();
            this.weldsControl.SetDialog();
            this.stiffenerDetailsControl.SetDialog();
            this.UpdateFormTitle();
            return;
        }

        public void CreateJointPanels()
        {
            // Creates at most one code-parameter control, for the family of CodeNumber, and never
            // replaces an existing one. EURO2004 and its two variants share ec32Control. Any other
            // code, EURO and UNKNOWN included, creates nothing.
            switch (base.CodeNumber)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    {
                        if (this.ec32Control != null)
                        {
                            return;
                        }
                        this.ec32Control = new SteelConnectionEC32Ui.CodeParamsEC32Control(this);
                        return;
                    }
                case JointCodeNumber.CM66:
                    {
                        if (this.cm66Control != null)
                        {
                            return;
                        }
                        this.cm66Control = new SteelConnections.CodeParamsCM66.CodeParamsCM66Control(this);
                        return;
                    }
                case JointCodeNumber.PN03200:
                    {
                        if (this.pn90Control != null)
                        {
                            return;
                        }
                        this.pn90Control = new ConnectionParamsUi.PN90ParamsControl(this);
                        return;
                    }
                default:
                    {
                        return;
                    }
            }
        }

        /// <summary>
        /// The UNKNOWN code gets no L7 tab, only a caption refresh.
        /// </summary>
        public void AddJointLayout()
        {
            var currentName = "";
            if (base.CodeNumber == JointCodeNumber.UNKNOWN)
            {
                base.System.SetCaption();
                return;
            }
            // The selected tab's name is saved so it can be selected again after L7 is rebuilt. If
            // that tab was L7 itself, the new L7 is selected.
            var current = base.Layout.Current;
            if (current != null)
            {
                currentName = current.Name;
            }
            // The old L7 is removed first, so a code change never leaves two L7 tabs. A code with
            // no matching control ends with no L7 at all.
            if (base.Layout.GetItem("L7") != null)
            {
                base.Layout.RemoveLayout("L7");
            }
            // For example, switching from CM66 to PN03200 while on L3: the CM66 L7 is removed, the
            // pn90Control tab is added as L7 with index 6, and L3 is selected again, provided
            // pn90Control exists.
            switch (base.CodeNumber)
            {
                // EURO has no code tab; the general tab is selected instead.
                case JointCodeNumber.EURO:
                    {
                        base.Layout.SelectLayout("L1");
                        return;
                    }
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    {
                        // A null control means CreateJointPanels did not create one for this code;
                        // the old L7 is already gone and nothing is added.
                        if (this.ec32Control == null)
                        {
                            return;
                        }
                        this.ec32Control.SetLayout();
                        base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L7", "", Texts.CodeParametersTitle(), 2, this.ec32Control, null, 6));
                        base.Layout.Setup();
                        // An empty saved name, when no tab was current, skips reselection.
                        if (currentName.Length <= 0)
                        {
                            return;
                        }
                        base.Layout.SelectLayout(currentName);
                        return;
                    }
                case JointCodeNumber.CM66:
                    {
                        if (this.cm66Control == null)
                        {
                            return;
                        }
                        this.cm66Control.SetLayout();
                        base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L7", "", Texts.CodeParametersTitle(), 2, this.cm66Control, null, 6));
                        base.Layout.Setup();
                        if (currentName.Length <= 0)
                        {
                            return;
                        }
                        base.Layout.SelectLayout(currentName);
                        return;
                    }
                case JointCodeNumber.PN03200:
                    {
                        if (this.pn90Control == null)
                        {
                            return;
                        }
                        this.pn90Control.SetLayout();
                        base.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L7", "", Texts.CodeParametersTitle(), 2, this.pn90Control, null, 6));
                        base.Layout.Setup();
                        if (currentName.Length > 0)
                        {
                            base.Layout.SelectLayout(currentName);
                        }
                        return;
                    }
                default:
                    {
                        return;
                    }
            }
        }

        /// <summary>
        /// Depends on the form existing; for the UNKNOWN code the title and panels are left as they are.
        /// </summary>
        public void UpdateFormTitle()
        {
            if (base.CodeNumber == JointCodeNumber.UNKNOWN)
            {
                return;
            }
            // The title is built in three assignments: the knee-type title, then " - ", then
            // ThisData.Global.CodeName.
            if (base.ThisData.Global.kneeType == Data.GlobalParams.Type.beam2column)
            {
                this.mainForm.Text = Texts.BeamToColumnFormTitle();
            }
            else
            {
                this.mainForm.Text = Texts.BeamToContinuousColumnFormTitle();
            }
            this.mainForm.Text = this.mainForm.Text + " - ";
            this.mainForm.Text = this.mainForm.Text + base.ThisData.Global.CodeName;
            // Only the control of the current code family is refreshed, and only if
            // CreateJointPanels made it; other codes pass through with no action.
            switch (base.CodeNumber)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    {
                        if (this.ec32Control != null)
                        {
                            this.ec32Control.SetDialog();
                        }
                        break;
                    }
                case JointCodeNumber.CM66:
                    {
                        if (this.cm66Control != null)
                        {
                            this.cm66Control.SetDialog();
                        }
                        break;
                    }
                case JointCodeNumber.PN03200:
                    {
                        if (this.pn90Control != null)
                        {
                            this.pn90Control.SetDialog();
                        }
                        break;
                    }
            }
            // For every code except UNKNOWN, the plates, stiffeners and bolts tabs adapt to
            // CodeNumber after the title is set.
            this.platesControl.UpdateGroupVisibility(base.CodeNumber);
            this.stiffenersControl.UpdateForJointCode(base.CodeNumber);
            this.boltsControl.UpdateForJointCode(base.CodeNumber);
            return;
        }

        public void SetJointData()
        {
            // Uses the same dispatch as UpdateFormTitle but calls SetData on the current code's
            // control. A code without a created control does nothing.
            switch (base.CodeNumber)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    {
                        if (this.ec32Control == null)
                        {
                            return;
                        }
                        this.ec32Control.SetData();
                        return;
                    }
                case JointCodeNumber.CM66:
                    {
                        if (this.cm66Control == null)
                        {
                            return;
                        }
                        this.cm66Control.SetData();
                        return;
                    }
                case JointCodeNumber.PN03200:
                    {
                        if (this.pn90Control == null)
                        {
                            return;
                        }
                        this.pn90Control.SetData();
                        return;
                    }
                default:
                    {
                        return;
                    }
            }
        }

        public override REXConnectionBaseFactory<Data, SteelConnectionExtension> InitFactory(ESteelConnectionContext connectionContext)
        {
            // Each of the three contexts gets its own factory built on this extension; any other
            // context returns null.
            switch (connectionContext)
            {
                case ESteelConnectionContext.Revit:
                    {
                        return new SteelConnections.BeamColumnConnectionFactory(this);
                    }
                case ESteelConnectionContext.Robot:
                    {
                        return new KneeConnection.KneeConnectionFactory(this);
                    }
                case ESteelConnectionContext.SOLRADEX:
                    {
                        return new SteelBoltedConnections.BoltedConnectionFactory(this);
                    }
            }
            return null;
        }

        public override Data CreateEmptyData()
        {
            // Returns a new Data bound to this extension without calling SetDefaults, unlike the
            // object OnDataLoad creates.
            return new Data(this);
        }
    }
}
