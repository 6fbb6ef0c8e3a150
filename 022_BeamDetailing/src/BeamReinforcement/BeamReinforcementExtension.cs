/*
 * Hosts a beam reinforcement editor inside the REX framework: it picks a host-specific handler,
 * builds the input pages, and moves data between the pages and a shared BeamDesignData. OnCreate
 * chooses the handler from the host interface type and whether the run is an API context.
 * OnCreateDialogs builds the controls that OnCreateLayout then places on pages "L1" to "L10", so
 * it must run first. UpdateDialogs loads the model into every page, and OnSetData writes every
 * page back. The name of the active page is kept in the beam data's UserComment, so the same page
 * reopens after a reload.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using REX.Common;
using BeamGeometry;

namespace BeamReinforcement
{
    internal sealed class BeamReinforcementExtension : REXExtension
    {
        /// <summary>
        /// Created once in the constructor and never replaced; GetData and GetBeamData both return
        /// this same instance.
        /// </summary>
        private BeamDesign.BeamDesignData beamData;
        private BeamResults beamResults;

        /// <summary>
        /// Only true while RefreshNameOverride runs, so during that call OnGetExtensionName reports
        /// "ReinforcementBeamAreas" instead of the framework name.
        /// </summary>
        private bool useAreasName;

        /// <summary>
        /// Set in OnCreate only for the SOLRADEX interface type; it switches in the Solradex
        /// geometry controls and changes how OnCanRun and OnClose behave.
        /// </summary>
        internal bool isGeometryProduct;
        /// <summary>
        /// True only on the geometry product when RunContext is "SOLRADEXFormwork"; OnCreateLayout
        /// then hides most pages.
        /// </summary>
        internal bool isFormworkRun;
        private bool arbitraryEnabled;
        private bool torsionEnabled;
        /// <summary>
        /// Plain flag read by IsBusy; this class only sets it to false, in the constructor and at
        /// the end of RefreshNameOverride.
        /// </summary>
        private bool busy;

        /// <summary>
        /// Stays false unless OnCreate runs with the Revit interface type and a UI, so the
        /// calculation page and control exist only in that case.
        /// </summary>
        private bool calculationEnabled;

        // Dialogs
        private REX.DReinfBeam.Resources.Dialogs.MainForm mainForm;
        private REX.DReinfBeam.Resources.Dialogs.MainControl mainControl;
        private BeamGeometryControl geometryControl;
        private REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradex geomSolradexControl;
        private REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradexSection geomSolradexSectionControl;
        private App.SectionDrawing.SectionDrawPanel sectionDrawPanel;
        private Stirrup.StirrupSettingsControl stirrupSettingsControl;
        private StirrupZones.StirrupZoneControl stirrupZoneControl;
        private ReinforcedBeamBars.BarsMainControl barsMainControl;
        private ReinforcementBarsUI.BarsAddControl barsAddControl;
        private BarPlacement.Ui.BarsAddUserControl barsAddUserControl;
        private REX.DReinfBeam.Resources.Dialogs.UserControlArbitrary arbitraryControl;
        private TorsionControl torsionControl;
        private CalculationControl calculationControl;

        // Fabricators and Extensions
        private ExtensionCommands.IRebarExtension extensionHandler;



        // The Model
        private REX.API.Reinforcement.Beam.Geometry geometry;
        private REX.API.Reinforcement.Beam.BarsAdditional barsAdditionalFirst;
        private REX.API.Reinforcement.Beam.BarsAdditional barsAdditionalSecond;
        private REX.API.Reinforcement.Beam.BarsMain barsMain;
        private REX.API.Reinforcement.Beam.Stirrups stirrups;
        private REX.API.Reinforcement.Beam.StirrupsDistribution stirrupsDistribution;
        private REX.API.Reinforcement.Beam.ReinforcementAreas reinforcementAreas;

        /// <summary>
        /// Shared list that extensions use to exchange data; SetExtraObjects replaces the reference
        /// rather than copying the items.
        /// </summary>
        private List<object> extraObjects;

        /// <summary>
        /// Created lazily by GetAPI, so every caller gets the same wrapper instance.
        /// </summary>
        private REX.DReinfBeam.ExtensionAPI extensionApi;    // External API for Ext as REXAPI

        /// <summary>
        /// Arbitrary input starts enabled and torsion disabled; calculation is left at false until
        /// OnCreate decides. The model objects returned by the accessors are created here and never
        /// replaced.
        /// </summary>
        public BeamReinforcementExtension(REXApplication App) : base(App)
        {
            beamData = new BeamDesign.BeamDesignData(this);
            beamResults = new BeamResults(this);
            useAreasName = false;
            SetArbitraryEnabled(true);
            SetTorsionEnabled(false);
            SetBusy(false);
            geometry = new REX.API.Reinforcement.Beam.Geometry();
            barsAdditionalFirst = new REX.API.Reinforcement.Beam.BarsAdditional();
            barsAdditionalSecond = new REX.API.Reinforcement.Beam.BarsAdditional();
            barsMain = new REX.API.Reinforcement.Beam.BarsMain();
            stirrups = new REX.API.Reinforcement.Beam.Stirrups();
            stirrupsDistribution = new REX.API.Reinforcement.Beam.StirrupsDistribution();
            reinforcementAreas = new REX.API.Reinforcement.Beam.ReinforcementAreas();
            extraObjects = new List<object>();
        }

        #region REX extension methods

        public override bool OnInitialize()
        {
            // Regional settings support is turned on only for the Revit interface type, before the
            // base initialization runs.
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit) ExtensionContext.Control.RegionalSettingsSupport = true;
            return base.OnInitialize();
        }
        public override void OnCreate()
        {
            // Checks the handler before anything else so that a repeated OnCreate call neither
            // runs the base creation again nor replaces the handler.
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit) Revit.AutoSelectionRestore = true;
            if (extensionHandler == null)
            {
                base.OnCreate();
                if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit)
                {
                    // The calculation page is enabled only when this host runs with a UI;
                    // OnCreateDialogs and OnCreateLayout read this flag later.
                    if (!ExtensionContext.Control.NoUI) SetCalculationEnabled(true);
                    if (ExtensionContext.Control.APIContext) extensionHandler = new BeamRebarExtensions.BeamRebarExtension(this);
                    else extensionHandler = new BeamDetailing.RebarBeamExtension(this);
                }
                else if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Robot)
                {
                    if (ExtensionContext.Control.APIContext) extensionHandler = new App.Extensions.ExtensionAdapter(this);
                    else extensionHandler = new App.Host.BeamReinforcementExtension(this);
                    SetArbitraryEnabled(true);
                }
                else if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.SOLRADEX)
                {
                    isGeometryProduct = true;
                    // Formwork mode depends only on the exact RunContext string, and only on the
                    // geometry product.
                    isFormworkRun = (ExtensionContext.Control.RunContext == "SOLRADEXFormwork");
                    if (ExtensionContext.Control.APIContext) extensionHandler = new ApiFormworkHandler(this);
                    else extensionHandler = new RebarBeam.BeamRebarExtension(this);
                    // SOLRADEX hosts never get the arbitrary page at startup. ToggleArbitraryLayout can
                    // still add it later.
                    SetArbitraryEnabled(false);
                }
                else if (!ExtensionContext.Control.APIContext)
                {
                    // For any other host type outside API context a TertiaryHandler is used; in
                    // API context on such a host no handler is assigned.
                    extensionHandler = new TertiaryHandler(this);
                }
            }
            // The handler's own creation step runs on every OnCreate call except when the standard
            // run context is OperationClear.
            if (ExtensionContext.Control.StandardRunContext != REXExtensionContext.REXStandardRunContext.OperationClear) extensionHandler.OnCreate();
        }
        public override void OnCreateDialogs()
        {
            base.OnCreateDialogs();
            // The drawing panel is created first because every page added in OnCreateLayout uses
            // it as its left-hand view.
            sectionDrawPanel = new App.SectionDrawing.SectionDrawPanel(this);
            if ((isGeometryProduct) && (isFormworkRun)) sectionDrawPanel.DimensionsEnabled = false;
            geometryControl = new BeamGeometryControl(this);
            if (isGeometryProduct)
            {
                geomSolradexControl = new REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradex(this);
                geomSolradexSectionControl = new REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradexSection(this);
            }
            stirrupSettingsControl = new Stirrup.StirrupSettingsControl(this);
            stirrupZoneControl = new StirrupZones.StirrupZoneControl(this);
            barsMainControl = new ReinforcedBeamBars.BarsMainControl(this);
            barsAddControl = new ReinforcementBarsUI.BarsAddControl(this);
            barsAddUserControl = new BarPlacement.Ui.BarsAddUserControl(this);
            // The arbitrary and calculation controls are created only when their flags are on. The
            // torsion control is not made here; ToggleTorsionLayout creates it when needed.
            if (IsArbitraryEnabled()) arbitraryControl = new REX.DReinfBeam.Resources.Dialogs.UserControlArbitrary(this);
            if (IsCalculationEnabled()) calculationControl = new CalculationControl(this);
        }
        public override void OnCreateLayout()
        {
            base.OnCreateLayout();
            // mainForm is created lazily by GetForm, so the form must already exist when the
            // layout is built.
            mainForm.SetLayout();
            geometryControl.ShowPanel();
            if (isGeometryProduct)
            {
                geomSolradexControl.SetLayout();
                geomSolradexSectionControl.SetLayout();
            }
            stirrupSettingsControl.ShowSettingsDialog();
            barsAddControl.RegisterControl();
            barsAddUserControl.OpenExtensionPanel();
            barsMainControl.RegisterControl();
            stirrupZoneControl.RegisterControl();
            if (IsCalculationEnabled()) calculationControl.SetupLayout();
            // These print and calculation menu commands are hidden on every host.
            UI.HideCommand("ToolStripSeparatorBPrint");
            UI.HideCommand("ToolStripMenuItemPrint");
            UI.HideCommand("toolStripSeparator7");
            UI.HideCommand("MenuItemPrint");
            UI.HideCommand("MenuItemCalculations");
            Layout.ConstOptions = 2065L;
            Layout.ConstOptions |= 49216L;
            // Page "L1" uses the general geometry control for the Revit and Robot interface types
            // and the Solradex geometry control for SOLRADEX; any other host gets no "L1" page,
            // while GetItem("L1") below still needs one.
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit) Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", REX.DReinfBeam.Resources.Strings.Texts.ListType1(), 4L, sectionDrawPanel, geometryControl, 0));
            else if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Robot) Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", REX.DReinfBeam.Resources.Strings.Texts.ListType1(), 4L, sectionDrawPanel, geometryControl, 0));
            else if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.SOLRADEX) Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", REX.DReinfBeam.Resources.Strings.Texts.ListType1(), 4L, sectionDrawPanel, geomSolradexControl, 0));
            // The last constructor argument is the page order. Pages "L2" to "L6" exist on every
            // host, and "L9" is left out here because ToggleTorsionLayout adds it on demand.
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L2", "", REX.DReinfBeam.Resources.Strings.Texts.ListType2(), 4L, sectionDrawPanel, stirrupSettingsControl, 1));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L3", "", REX.DReinfBeam.Resources.Strings.Texts.ListType3(), 4L, sectionDrawPanel, stirrupZoneControl, 2));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L4", "", REX.DReinfBeam.Resources.Strings.Texts.ListType4(), 4L, sectionDrawPanel, barsMainControl, 3));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L5", "", REX.DReinfBeam.Resources.Strings.Texts.ListType6(), 4L, sectionDrawPanel, barsAddUserControl, 4));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L6", "", REX.DReinfBeam.Resources.Strings.Texts.ListType7(), 4L, sectionDrawPanel, barsAddControl, 5));
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.SOLRADEX)
            {
                Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L7", "", REX.DReinfBeam.Resources.Strings.Texts.ListType8(), 4L, sectionDrawPanel, geomSolradexSectionControl, 6));
            }
            if (IsArbitraryEnabled())
            {
                Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L8", "", REX.DReinfBeam.Resources.Strings.Texts.ListType9(), 4L, sectionDrawPanel, arbitraryControl, 7));
            }
            if (IsCalculationEnabled())
            {
                Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L10", "", REX.DReinfBeam.Resources.Strings.Texts.ListType11(), 4L, sectionDrawPanel, calculationControl, 8));
            }
            if (isFormworkRun)
            {
                // In formwork runs every page from "L2" to "L10" is hidden except "L7" and "L9".
                // "L10" is looked up only when calculation is enabled, and the null check covers
                // pages that were never added, such as "L8" when arbitrary input is off. Example:
                // SOLRADEX formwork without calculation leaves only "L1" and "L7" visible.
                for (int i = 2; i <= 10; i++)
                {
                    if (i != 7 && i != 9 && (i != 10 || IsCalculationEnabled()))
                    {
                        REXLayoutItem LayoutTemp = Layout.GetItem("L" + i.ToString());
                        if (LayoutTemp != null)
                        {
                            LayoutTemp.Visible = false;
                        }
                    }
                }
            }
            REXLayoutItem Lx = Layout.GetItem("L1");
            // Printing is disabled for the first page even though the print menu items were
            // already hidden above.
            Lx.DisableCommands.Add("ToolStripMenuItemPrint");
        }
        public override void OnSetDialogs()
        {
            base.OnSetDialogs();
            if (extensionHandler != null) extensionHandler.OnSetDialogs();
            // The handler prepares its state first, and then every control is filled from the
            // model.
            UpdateDialogs();
        }
        /// <summary>
        /// Adds page "L8" when a is true and it is missing, and removes it when a is false and it
        /// exists. The control is created, and filled once, only the first time it is needed. This
        /// method does not change arbitraryEnabled, so OnSetData and UpdateDialogs still follow
        /// that flag.
        /// </summary>
        public void ToggleArbitraryLayout(bool a)
        {
            if (Layout.GetItem("L8") == null)
            {
                if (a)
                {
                    if (arbitraryControl == null)
                    {
                        arbitraryControl = new REX.DReinfBeam.Resources.Dialogs.UserControlArbitrary(this);
                        arbitraryControl.SetDialog();
                    }
                    Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L8", "", REX.DReinfBeam.Resources.Strings.Texts.ListType9(), 4L, sectionDrawPanel, arbitraryControl, 7));
                    // Layout.Setup is called after adding a page at runtime; removing a page is
                    // not followed by a Setup call.
                    Layout.Setup();
                }
            }
            else if ((Layout.GetItem("L8") != null) && !a)
            {
                Layout.RemoveLayout("L8");
            }
        }
        public void ToggleTorsionLayout(bool a)
        {
            // Torsion can be switched on only for a rectangular section. With a true and any other
            // section type, neither branch runs and nothing changes.
            if (a && (GetBeamData().SpanGeometry.Section == REX.DReinfBeam.eBeamSection.Rectangular))
            {
                SetTorsionEnabled(true);
                // The control is created only once. Removing the page does not clear
                // torsionControl, so the page is added again whenever it is missing.
                if (torsionControl == null) torsionControl = new TorsionControl(this);
                // Example: switching torsion off and on again removes "L9" but keeps
                // torsionControl, so the second call skips creating the control and only adds the
                // page again.
                if (Layout.GetItem("L9") == null)
                {
                    Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L9", "", REX.DReinfBeam.Resources.Strings.Texts.ListType10(), 4L, sectionDrawPanel, torsionControl, 9));
                    Layout.Setup();
                }
            }
            else if ((Layout.GetItem("L9") != null) && !a)
            {
                SetTorsionEnabled(false);
                Layout.RemoveLayout("L9");
            }
        }
        /// <summary>
        /// Writes every existing control back into the model. The null checks cover controls that
        /// only some hosts or flags create, and the flag checks skip arbitrary, torsion or
        /// calculation pages that are switched off even if their control exists.
        /// </summary>
        public override void OnSetData()
        {
            base.OnSetData();
            if (geometryControl != null) geometryControl.SaveOptions();
            if (geomSolradexControl != null) geomSolradexControl.SetData();
            if (barsAddControl != null) barsAddControl.SaveModel();
            if (barsAddUserControl != null) barsAddUserControl.SaveBarModel();
            if (barsMainControl != null) barsMainControl.SaveToDesignData();
            if (stirrupSettingsControl != null) stirrupSettingsControl.StoreStirrupData();
            if (stirrupZoneControl != null) stirrupZoneControl.CommitZoneState();
            if (geomSolradexSectionControl != null) geomSolradexSectionControl.SetData();
            if (IsArbitraryEnabled()) { if (arbitraryControl != null) arbitraryControl.SetData(); }
            if (IsTorsionEnabled()) { if (torsionControl != null) torsionControl.SaveData(); }
            if (IsCalculationEnabled()) { if (calculationControl != null) calculationControl.SaveData(); }
            if (mainForm != null) mainForm.SetData();
        }
        
        /// <summary>
        /// Two keys get dedicated texts; any other key is looked up by name in the resource
        /// manager.
        /// </summary>
        public override string OnGetText(string a)
        {
            if (a == "REX_ModuleDescription") return REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription();
            if (a == "REX_VersionInfo") return REX.DReinfBeam.Resources.Strings.Texts.RexVersionInfo();
            return REX.DReinfBeam.Resources.Strings.Texts.ResourceManager.GetString(a);
        }

        public override string OnGetExtensionName(REXExtensionNameContext a)
        {
            if (useAreasName) return "ReinforcementBeamAreas";
            return base.OnGetExtensionName(a);
        }

        /// <summary>
        /// On the geometry product the handler's CanClose answer decides whether the run may start,
        /// and the base check is not used.
        /// </summary>
        public override bool OnCanRun()
        {
            // On the geometry product the run check is delegated to the handler, which is cast to
            // the type created for SOLRADEX outside API context.
            if (isGeometryProduct) return ((RebarBeam.BeamRebarExtension)GetContextHandler()).CanClose();
            return base.OnCanRun();
        }
        public override void OnRun()
        {
            base.OnRun();
            if (extensionHandler != null) extensionHandler.OnRun();
        }
        public override void OnShowResults()
        {
            base.OnShowResults();
            // Errors are cleared after the base class shows the results, so they do not carry over
            // to the next run.
            this.System.SystemBase.Errors.Clear();
        }

        public override bool OnCanActivateLayout(REXLayoutItem a)
        {
            // Leaving the calculation page commits its pending input before the base class decides
            // whether the switch may happen.
            if ((Layout.Current != null) && ("L10" == Layout.Current.Name)) calculationControl.CommitInput();
            return base.OnCanActivateLayout(a);
        }
        public override void OnActivateLayout(REXLayoutItem a, bool b)
        {
            // A null item is ignored before the base call. Only activation (b true) updates the
            // stored page name and the drawing region.
            if (a == null) return;
            base.OnActivateLayout(a, b);
            if (b == true)
            {
                // Saving the page name in the beam data lets UpdateDialogs reselect it after a
                // load.
                GetBeamData().UserComment = a.Name;
                switch (a.Name)
                {
                    case "L1":
                        // On the geometry product the first region shows the span currently
                        // selected in the Solradex geometry control rather than just being
                        // selected.
                        if (isGeometryProduct) sectionDrawPanel.SetRegionValue(0, geomSolradexControl.GetCurrentSpan());
                        else sectionDrawPanel.SelectRegion(0);
                        break;
                    case "L2":
                        sectionDrawPanel.SelectRegion(1);
                        break;
                    case "L3":
                        sectionDrawPanel.SelectRegion(2);
                        break;
                    case "L4":
                        sectionDrawPanel.SelectRegion(3);
                        break;
                    case "L5":
                        int iTemp;
                        // The success result of TryGetCurrentIndex is ignored; whatever it writes
                        // to iTemp is passed on as the region value. The same variable is reused
                        // for "L6".
                        barsAddUserControl.TryGetCurrentIndex(out iTemp);
                        sectionDrawPanel.SetRegionValue(4, iTemp);
                        break;
                    case "L6":
                        barsAddControl.TryGetCurrentIndex(out iTemp);
                        sectionDrawPanel.SetRegionValue(5, iTemp);
                        break;
                    case "L7":
                        sectionDrawPanel.SetRegionValue(6, geomSolradexSectionControl.GetCurrentSpan());
                        break;
                    case "L8":
                        if (IsArbitraryEnabled()) arbitraryControl.SetLayout();
                        sectionDrawPanel.SelectRegion(0);
                        break;
                    case "L9":
                        if (IsTorsionEnabled())
                        {
                            // Before the torsion view refreshes, every page is written back to the
                            // model so the view shows current input.
                            OnSetData();
                            torsionControl.RefreshView();
                        }
                        // Region 7 is selected even when torsion is disabled; in that case the
                        // torsion control is not refreshed.
                        sectionDrawPanel.SelectRegion(7);
                        break;
                    case "L10":
                        // The calculation page selects region 0 only when calculation is enabled;
                        // otherwise the region is left as it was.
                        if (IsCalculationEnabled()) sectionDrawPanel.SelectRegion(0);
                        break;
                    default:
                        break;
                }
            }
        }
        public override void OnErrorSelected(Autodesk.REX.Common.REXErrorsEventArgs a)
        {
            base.OnErrorSelected(a);
        }

        public override bool OnDataLoad()
        {
            // Pushes the whole current data set onto the framework's data stack before a file
            // load, so OnDataLoaded can pop it if the handler rejects the loaded data.
            return this.System.DataStackPush(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
        }
        public override void OnDataLoaded(bool a)
        {
            base.OnDataLoaded(a);
            if ((extensionHandler != null) && (!ExtensionContext.Control.APIContext))
            {
                // If the handler accepts the loaded data, the dialogs are refilled. Otherwise the
                // state pushed in OnDataLoad is popped and the handler reverts with OnDataBack.
                // Nothing is accepted or popped in API context or without a handler.
                if (extensionHandler.OnDataLoaded(a)) UpdateDialogs();
                else
                {
                    this.System.DataStackPop(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
                    extensionHandler.OnDataBack();
                }
            }
        }

        public override bool OnDataSave()
        {
            // The result of the base save is returned; OnSetData runs after it and does not affect
            // the return value.
            bool dataSaved = base.OnDataSave();
            OnSetData();
            return dataSaved;
        }

        public override bool OnClear(out bool a)
        {
            // The output flag is always set to true; the return value comes from the handler, or
            // is false when there is none.
            a = true;
            if (extensionHandler != null)
            {
                return extensionHandler.OnClear();
            }
            return false;
        }
        /// <summary>
        /// Enables or disables the bar and stirrup editors, plus torsion when it exists. Geometry,
        /// arbitrary and calculation controls are not affected.
        /// </summary>
        public void SetControlsEnabled(bool a)
        {
            if (barsMainControl != null)
            {
                barsMainControl.SetControlsEnabled(a);
            }
            if (barsAddControl != null)
            {
                barsAddControl.SetEnabledState(a);
            }
            if (barsAddUserControl != null)
            {
                barsAddUserControl.SetControlsEnabled(a);
            }
            if (stirrupSettingsControl != null)
            {
                stirrupSettingsControl.SetControlsEnabled(a);
            }
            if (stirrupZoneControl != null)
            {
                stirrupZoneControl.SetControlsEnabled(a);
            }
            if (torsionControl != null)
            {
                torsionControl.SetControlsEnabled(a);
            }
        }
        public void RefreshNameOverride()
        {
            // The flag is raised only around the handler call, so any name lookups made during
            // RemoveParametersFromHosts return the areas name. The cast assumes the handler type
            // created for the Revit interface type.
            useAreasName = true;
            if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit)
                if (null != extensionHandler)
                    ((BeamDetailing.RebarBeamExtension)extensionHandler).RemoveParametersFromHosts(this);
            useAreasName = false;
            SetBusy(false);
        }

        // Update dialogues from data
        private void UpdateDialogs()
        {
            // Fills controls in a fixed order and then activates a page. Unlike OnSetData, most
            // controls are used without null checks, so this relies on OnCreateDialogs having
            // built them.
            sectionDrawPanel.RebuildDrawing();
            geometryControl.LoadBeamData();
            if (isGeometryProduct) geomSolradexControl.SetDialog();
            barsAddControl.LoadModel();
            barsAddUserControl.LoadBarModel();
            barsMainControl.LoadFromDesignData();
            stirrupSettingsControl.LoadStirrupData();
            stirrupZoneControl.InitializeLayout();
            if (IsArbitraryEnabled()) arbitraryControl.SetDialog();
            if (IsTorsionEnabled()) torsionControl.LoadData();
            if (IsCalculationEnabled()) calculationControl.LoadData();
            mainForm.SetDialog();
            if (isGeometryProduct) geomSolradexSectionControl.SetDialog();
            
            // Set Layout and signal change
            if (GetBeamData().UserComment == "") GetBeamData().UserComment = "L1";
            else
            {
                // The saved page name falls back to "L1" when it is empty, no longer exists or is
                // hidden. Example: a saved "L8" on a host where arbitrary input is off has no such
                // page, so "L1" is selected.
                REXLayoutItem LayoutTemp = Layout.GetItem(GetBeamData().UserComment);
                if ((LayoutTemp == null) || !LayoutTemp.Visible) GetBeamData().UserComment = "L1";
            }
            Layout.SelectLayout(GetBeamData().UserComment);
            // Activation is called directly with b true so the drawing region and stored name
            // follow the selected page.
            OnActivateLayout(Layout.GetItem(GetBeamData().UserComment), true);

            // In formwork runs the host form's title is replaced by the beam name text after every
            // refresh.
            if (isFormworkRun) ThisApplication.GetExtension().GetForm().Text = REX.DReinfBeam.Resources.Strings.Texts.NameBeam();
        }
        #endregion

        public override bool Create()
        {
            bool bRes = base.Create();
            return bRes;
        }
        public override void Setup()
        {
            base.Setup();
        }
        public override bool OnCanClose()
        {
            return base.OnCanClose();
        }
        public override void OnClose()
        {
            // Outside the geometry product the handler's resources are released before the base
            // close, and only if it is the Revit detailing handler type.
            if (!isGeometryProduct)
            {
                BeamDetailing.RebarBeamExtension temp = GetContextHandler() as BeamDetailing.RebarBeamExtension;
                if (temp != null)
                {
                    temp.ReleaseResources();
                }
            }

            base.OnClose();

            // The controls are disposed explicitly only in API context; each one is checked for
            // null and earlier disposal first.
            if (ThisApplication.ThisExtension.ExtensionContext.Control.APIContext)
            {
                if (geometryControl != null) if (!geometryControl.IsDisposed) geometryControl.Dispose();
                if (geomSolradexControl != null) if (!geomSolradexControl.IsDisposed) geomSolradexControl.Dispose();
                if (sectionDrawPanel != null) if (!sectionDrawPanel.IsDisposed) sectionDrawPanel.Dispose();
                if (stirrupSettingsControl != null) if (!stirrupSettingsControl.IsDisposed) stirrupSettingsControl.Dispose();
                if (stirrupZoneControl != null) if (!stirrupZoneControl.IsDisposed) stirrupZoneControl.Dispose();
                if (barsMainControl != null) if (!barsMainControl.IsDisposed) barsMainControl.Dispose();
                if (barsAddControl != null) if (!barsAddControl.IsDisposed) barsAddControl.Dispose();
                if (barsAddUserControl != null) if (!barsAddUserControl.IsDisposed) barsAddUserControl.Dispose();
                if (arbitraryControl != null) if (!arbitraryControl.IsDisposed) arbitraryControl.Dispose();
                if (torsionControl != null) if (!torsionControl.IsDisposed) torsionControl.Dispose();
                if (calculationControl != null) if (!calculationControl.IsDisposed) calculationControl.Dispose();
                if (mainControl != null) if (!mainControl.IsDisposed) mainControl.Dispose();
                if (mainForm != null) if (!mainForm.IsDisposed) mainForm.Dispose();
            }

            // Cached calculations are cleared, and then a full garbage collection is forced and
            // finalizers are awaited.
            GetBeamData().ClearCalculations();
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        public override object Command(ref Autodesk.REX.Common.REXCommand a)
        {
            return base.Command(ref a);
        }
        public override object Event(ref Autodesk.REX.Common.REXEvent a)
        {
            base.Event(ref a);

            return null;
        }
        public REX.DReinfBeam.Resources.Dialogs.MainControl GetMainControl()
        {
            // Created on first request and reused after that; GetControl also goes through here.
            if (ReferenceEquals(mainControl, null)) mainControl = new REX.DReinfBeam.Resources.Dialogs.MainControl(this);
            return mainControl;
        }
        public bool ImportFromFile()
        {
            string FileName;
            Autodesk.REX.Common.REXEnvironment rexEnvironment = new Autodesk.REX.Common.REXEnvironment(Autodesk.REX.Common.EngineLocator.GetBeamReinforcementEngineName());
            global::System.Windows.Forms.OpenFileDialog OpenFileDialog1 = new global::System.Windows.Forms.OpenFileDialog();
            OpenFileDialog1.Filter = REX.DReinfBeam.Resources.Strings.Texts.RexCsvFilter();
            OpenFileDialog1.InitialDirectory = rexEnvironment.GetDocumentsLocation();
            // The chosen file's folder becomes the new default documents location. A trailing
            // backslash is removed; for example, a file at the drive root gives "C:\", which is
            // stored as "C:".
            if (OpenFileDialog1.ShowDialog(this.GetControl()) == global::System.Windows.Forms.DialogResult.OK)
            {
                FileName = OpenFileDialog1.FileName;
                string path = global::System.IO.Path.GetDirectoryName(FileName);
                if (path.EndsWith("\\")) path = path.Remove(path.Length - 1);
                rexEnvironment.SetDocumentsLocation(path);
            }
            else return false;

            if (FileName == "") return false;
            if (!global::System.IO.File.Exists(FileName)) return false;
            bool bResult = true;
            // The whole file is read as text and handed to the torsion control. Any exception,
            // including one from a torsion control that was never created, makes the method return
            // false.
            try
            {
                string contents = global::System.IO.File.ReadAllText(FileName);
                GetTorsionControl().ImportData(contents, FileName);
            }
            catch (Exception)
            {
                bResult = false;
            }
            return bResult;
        }

        public override REXExtensionForm GetForm()
        {
            // The form is created lazily on first request and reused; OnCreateLayout, OnSetData
            // and UpdateDialogs use this same instance.
            if (ReferenceEquals(mainForm, null)) mainForm = new REX.DReinfBeam.Resources.Dialogs.MainForm(this);
            return mainForm;
        }

        public override REXExtensionControl GetControl()
        {
            return GetMainControl();
        }

        public BeamDesign.BeamDesignData GetBeamData()
        {
            return beamData;
        }

        public BeamResults GetBeamResults()
        {
            return beamResults;
        }

        public bool IsArbitraryEnabled()
        {
            return arbitraryEnabled;
        }

        public void SetArbitraryEnabled(bool a)
        {
            arbitraryEnabled = a;
        }

        public bool IsTorsionEnabled()
        {
            return torsionEnabled;
        }

        public void SetTorsionEnabled(bool a)
        {
            torsionEnabled = a;
        }

        public bool IsBusy()
        {
            return busy;
        }

        public void SetBusy(bool a)
        {
            busy = a;
        }

        public bool IsCalculationEnabled()
        {
            return calculationEnabled;
        }

        public void SetCalculationEnabled(bool a)
        {
            calculationEnabled = a;
        }

        /// <summary>
        /// Returns the same object held by GetBeamResults, so framework and extension code share
        /// one results instance.
        /// </summary>
        public override REXResults GetResults() // Return Inherited class from REXResults to the framework
        {
            return beamResults;
        }
        public override REXData GetData() // Return Inherited class from REXData to the framework
        {
            return beamData;
        }
        public override object GetAPI()
        {
            // The API wrapper is built on first request and kept for later calls.
            if (extensionApi == null) extensionApi = new REX.DReinfBeam.ExtensionAPI(this);
            return extensionApi;
        }

        /// <summary>
        /// Returns true for hook and shape kinds, which ReportErrors treats as blocking. Geometry
        /// and span kinds return false with the item's message appended. Unknown kinds give an
        /// empty message and false.
        /// </summary>
        public bool TryGetErrorMessage(ErrorItem a, out string b)
        {
            switch (a.Kind)
            {
                case ErrorKind.HookType:
                case ErrorKind.HookUnsupported:
                    b = REX.DReinfBeam.Resources.Strings.Texts.ErrorTypeReinfHook();
                    return true;
                case ErrorKind.GeometryCheck:
                    b = REX.DReinfBeam.Resources.Strings.Texts.ErrorCheckGeom() + a.Message;
                    return false;
                case ErrorKind.ShapeType:
                    b = REX.DReinfBeam.Resources.Strings.Texts.ErrorTypeReinfShape();
                    return true;
                case ErrorKind.ElementSpan:
                    b = REX.DReinfBeam.Resources.Strings.Texts.ErrorElementSpan() + a.Message;
                    return false;
                default:
                    b = "";
                    return false;
            }
        }
        /// <summary>
        /// Walks the list in order and adds non-blocking items as warnings. At the first blocking
        /// item it adds an error, shows a message box, turns off the framework's errors dialog and
        /// stops, so later items are not recorded. With no UI nothing is recorded.
        /// </summary>
        public void ReportErrors(List<ErrorItem> a)
        {
            if (!ExtensionContext.Control.NoUI)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    ErrorItem CheckTmp = a[i];
                    string sResult = "";
                    if (TryGetErrorMessage(CheckTmp, out sResult))
                    {
                        this.System.SystemBase.Errors.AddError("MyError", sResult, null, Autodesk.REX.Common.REXErrorLevel.Error);
                        global::System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
                                                             sResult,
                                                             REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(),
                                                             global::System.Windows.Forms.MessageBoxButtons.OK);
                        ExtensionContext.Control.ShowErrorsDialog = false;
                        return;
                    }
                    else
                    {
                        this.System.SystemBase.Errors.AddError("MyError", sResult, null, Autodesk.REX.Common.REXErrorLevel.Warning);
                    }
                }
            }
        }
        /// <summary>
        /// An Error-level message is also shown in a message box and turns off the errors dialog.
        /// At any other level, an empty message alone turns off the dialog. With no UI nothing is
        /// recorded.
        /// </summary>
        public void ReportError(string a, Autodesk.REX.Common.REXErrorLevel b)
        {
            if (!ExtensionContext.Control.NoUI)
            {
                this.System.SystemBase.Errors.AddError("MyError", a, null, b);
                if (b == Autodesk.REX.Common.REXErrorLevel.Error)
                {
                    global::System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
                                                             a,
                                                             REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(),
                                                             global::System.Windows.Forms.MessageBoxButtons.OK);
                    ExtensionContext.Control.ShowErrorsDialog = false;
                    return;
                }
                else if (a == "") ExtensionContext.Control.ShowErrorsDialog = false;
            }
        }
        /// <summary>
        /// Returns true only when the user cancels loading newer data; a Fatal error is then
        /// recorded and the errors dialog is turned off. Without a UI it returns false and
        /// DefaultsApplied is left unchanged.
        /// </summary>
        public bool ConfirmNewerDataLoad()
        {
            if (!ExtensionContext.Control.NoUI)
            {
                string messageTemp = this.System.SystemMessage(REXSystem.SystemMesageType.NewerExtensionData);
                GetBeamData().DefaultsApplied = false;
                if (global::System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
                                                         messageTemp,
                                                         REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(),
                                                         global::System.Windows.Forms.MessageBoxButtons.OKCancel) == global::System.Windows.Forms.DialogResult.Cancel)
                {
                    this.System.SystemBase.Errors.AddError("MyErrorSerializable", messageTemp, null, Autodesk.REX.Common.REXErrorLevel.Fatal);
                    ExtensionContext.Control.ShowErrorsDialog = false;
                    return true;
                }
            }
            return false;
        }

        public App.SectionDrawing.SectionDrawPanel GetLayoutHost()
        {
            return sectionDrawPanel;
        }
        public BeamGeometryControl GetGeneralInput()
        {
            return geometryControl;
        }
        public REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradex GetGeomControl()
        {
            return geomSolradexControl;
        }
        public Stirrup.StirrupSettingsControl GetBeamControl()
        {
            return stirrupSettingsControl;
        }
        public StirrupZones.StirrupZoneControl GetStirrupZoneControl()
        {
            return stirrupZoneControl;
        }
        public ReinforcedBeamBars.BarsMainControl GetSupportControl()
        {
            return barsMainControl;
        }
        public ReinforcementBarsUI.BarsAddControl GetBarsAddControl()
        {
            return barsAddControl;
        }
        public BarPlacement.Ui.BarsAddUserControl GetBarsControl()
        {
            return barsAddUserControl;
        }
        public REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradexSection GetGeomSectionControl()
        {
            return geomSolradexSectionControl;
        }
        public REX.DReinfBeam.Resources.Dialogs.UserControlArbitrary GetArbitraryControl()
        {
            return arbitraryControl;
        }
        public TorsionControl GetTorsionControl()
        {
            return torsionControl;
        }
        public CalculationControl GetCalculationControl()
        {
            return calculationControl;
        }

        #region Non-REX-Framework Internal Classes Accessors
        /// <summary>
        /// The handler chosen in OnCreate; it can be null if OnCreate has not run or no handler
        /// matched the host.
        /// </summary>
        public ExtensionCommands.IRebarExtension GetContextHandler()
        {
            return extensionHandler;
        }
        #endregion

        #region Accessors for model REX.API.Reinforcement
        /// <summary>
        /// These model objects are created in the constructor and never replaced, so callers always
        /// get the same instances.
        /// </summary>
        public REX.API.Reinforcement.Beam.Geometry GetGeometry()
        {
            return geometry;
        }
        public REX.API.Reinforcement.Beam.BarsAdditional GetAdditionalBarsFirst()
        {
            return barsAdditionalFirst;
        }
        public REX.API.Reinforcement.Beam.BarsAdditional GetAdditionalBarsSecond()
        {
            return barsAdditionalSecond;
        }
        public REX.API.Reinforcement.Beam.BarsMain GetBarsMain()
        {
            return barsMain;
        }
        public REX.API.Reinforcement.Beam.Stirrups GetStirrups()
        {
            return stirrups;
        }
        public REX.API.Reinforcement.Beam.StirrupsDistribution GetStirrupsDistribution()
        {
            return stirrupsDistribution;
        }
        public REX.API.Reinforcement.Beam.ReinforcementAreas GetReinforcementAreas()
        {
            return reinforcementAreas;
        }
        #endregion

        #region Accessors for extensions data sharing
        public List<object> GetExtraObjects()
        {
            return extraObjects;
        }
        /// <summary>
        /// The list passed in is stored as is, and later changes made by the caller show through
        /// GetExtraObjects.
        /// </summary>
        public void SetExtraObjects(List<object> extDataModelRegs)
        {
            extraObjects = extDataModelRegs;
        }
        #endregion
    }
}
