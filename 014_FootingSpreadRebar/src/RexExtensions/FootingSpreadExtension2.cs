using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using Autodesk.REX.Common;
using REX.Common;
using REX.DReinfFootingSpread;
using REX.DReinfFootingSpread.Resources.Strings;
using FootingReinforcement;
using Footing.Design.Ui;

namespace RexExtensions
{
    /// <summary>
    /// Core of the spread-footing extension: it hands the framework the footing data as the
    /// extension's data object. FootingSpreadExtension2 gives the same object to the module under
    /// its own type.
    /// </summary>
    internal abstract class FootingSpreadExtensionCore : REXExtension
    {
        protected FootingSpreadExtensionCore(REXApplication App)
            : base(App)
        {
        }

        protected abstract FootingReinforcementData FootingData { get; }

        public override REXData GetData()
        {
            return FootingData;
        }
    }

    /// <summary>
    /// Main extension of the spread-footing reinforcement module ("DReinfFootingSpread"). It owns
    /// the footing data, the input pages and the host handler, which it chooses in OnCreate: the
    /// BIM-host handler (FootingSpreadRebar.FootingReinforcementExtension, which also exports to the
    /// analysis program in the "Robot" run context) or the detailing-host handler
    /// (FootingSpreadExtension.RebarFootingExtension).
    /// </summary>
    internal class FootingSpreadExtension2 : FootingSpreadExtensionCore, IRebarHost
    {
        private readonly FootingReinforcementData data;
        private readonly REXResults results;
        private readonly ReinforcementSync reinforcementSync;
        private readonly DataConfiguration dataConfiguration;

        private IExportCommand extensionHandler;

        private REX.DReinfFootingSpread.Resources.Dialogs.MainForm mainForm;
        private REX.DReinfFootingSpread.Resources.Dialogs.MainControl mainControl;
        private GeometryPanel geometryPanel;
        private FootingSpreadGeometry.FootingSpreadControl footingSpreadControl;
        private Footing.StirrupControls.StirrupControl stirrupControl;
        private ReinforcementDataPanel bottomBarsPanel;
        private ReinforcementDataPanel topBarsPanel;
        private ReinforcementDataPanel dowelsPanel;
        private ReinforcementDataPanel reinforcementPanel;

        private bool barsAuto;
        private bool databasePanelOpen;

        public FootingSpreadExtension2(REXApplication App)
            : base(App)
        {
            data = new FootingReinforcementData(this);
            results = new REXResults(this);
            reinforcementSync = new ReinforcementSync(this);
            dataConfiguration = new DataConfiguration(data);
        }

        protected override FootingReinforcementData FootingData
        {
            get { return data; }
        }

        #region REX extension methods

        public override bool OnInitialize()
        {
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.Revit) ExtensionContext.Control.RegionalSettingsSupport = true;
            return base.OnInitialize();
        }

        /// <summary>
        /// Chooses the handler once, by host: the BIM host gets the Revit handler, the detailing
        /// host the drawing handler. A clear operation creates the extension without letting the
        /// handler run its own creation step.
        /// </summary>
        public override void OnCreate()
        {
            if (extensionHandler == null)
            {
                base.OnCreate();
                if (ThisApplication.Context2.Product.Type == REXInterfaceType.Revit)
                {
                    extensionHandler = new FootingSpreadRebar.FootingReinforcementExtension(this);
                }
                else if (ThisApplication.Context2.Product.Type == REXInterfaceType.SOLRADEX)
                {
                    extensionHandler = new FootingSpreadExtension.RebarFootingExtension(this);
                }
            }
            if (extensionHandler != null && ExtensionContext.Control.StandardRunContext != REXExtensionContext.REXStandardRunContext.OperationClear)
                extensionHandler.OnCreate();
        }

        public override void OnCreateDialogs()
        {
            base.OnCreateDialogs();
            mainControl.SetImageList();
            geometryPanel = new GeometryPanel(this);
            footingSpreadControl = new FootingSpreadGeometry.FootingSpreadControl(this);
            stirrupControl = new Footing.StirrupControls.StirrupControl(this);
            bottomBarsPanel = new ReinforcementDataPanel(this, () => data.BottomBars);
            topBarsPanel = new ReinforcementDataPanel(this, () => data.TopBars);
            dowelsPanel = new ReinforcementDataPanel(this, () => data.BarSets);
            reinforcementPanel = new ReinforcementDataPanel(this, () => data.Catalog);
            geometryPanel.BindToExtension();
            footingSpreadControl.ConnectToHost();
        }

        /// <summary>
        /// Pages: L1 geometry, L2 bottom bars, L3 top bars (hidden by the geometry page for a
        /// trapezoid footing), L4 dowels, L5 pier stirrups, L6 bar database.
        /// </summary>
        public override void OnCreateLayout()
        {
            base.OnCreateLayout();
            mainForm.SetLayout();
            // the detailing host edits the drawn element (name, count, axes, level, steel column) on the
            // geometry panel; the BIM host shows the footing read from the model on the footing page
            REXExtensionControl geometryPage = footingSpreadControl;
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.SOLRADEX) geometryPage = geometryPanel;
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", Texts.ListType1Text(), 4L, null, geometryPage, 0));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L2", "", Texts.ListType2Text(), 4L, null, bottomBarsPanel, 1));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L3", "", Texts.ListType3Text(), 4L, null, topBarsPanel, 2));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L4", "", Texts.ListType4Text(), 4L, null, dowelsPanel, 3));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L5", "", Texts.ListType5Text(), 4L, null, stirrupControl, 4));
            Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L6", "", Texts.ListType6Text(), 4L, null, reinforcementPanel, 5));
            REXLayoutItem item = Layout.GetItem("L6");
            if (item != null) item.Visible = databasePanelOpen;
        }

        public override void OnSetDialogs()
        {
            base.OnSetDialogs();
            if (extensionHandler != null) extensionHandler.OnSetDialogs();
            ApplyCatalogDefaults();
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.SOLRADEX) geometryPanel.LoadFromModel();
            else footingSpreadControl.LoadFromModel();
            stirrupControl.LoadData();
            bottomBarsPanel.LoadFromModel();
            topBarsPanel.LoadFromModel();
            dowelsPanel.LoadFromModel();
            reinforcementPanel.LoadFromModel();
        }

        /// <summary>
        /// A part with no bar chosen yet takes the choices stored by name (a footing reinforced
        /// before), else (a footing reinforced for the first time) the first bar type of the catalog
        /// and its first item; its hooks take the first hook entry, the stirrups the third (as the
        /// generation's own defaults do).
        /// </summary>
        private void ApplyCatalogDefaults()
        {
            ReadOnlyCollection<BarBendingShape> shapes = data.Catalog.GetShapes();
            ReadOnlyCollection<Geometry.PolarSegment> angles = data.Catalog.GetAngles();
            if (shapes.Count == 0 || shapes[0].GetItems().Count == 0 || angles.Count == 0) return;
            FootingReinforcementData.PartParams[] parts = { data.BottomBars, data.TopBars, data.Spacing, data.Stirrups };
            foreach (FootingReinforcementData.PartParams part in parts)
            {
                Geometry.PolarSegment hook = part == data.Stirrups ? angles[Math.Min(2, angles.Count - 1)] : angles[0];
                if (part.Layout == null)
                {
                    part.Layout = FindShape(shapes, part.LayoutName);
                    part.BarChoice = FindItem(part.Layout, part.BarName);
                    part.BarType = FindAngle(angles, part.HookName, hook);
                    part.LayoutName = part.Layout.GetName();
                    part.BarName = part.BarChoice.GetBar().GetName();
                    part.HookName = part.BarType.GetName();
                }
                if (part.SecondaryLayout == null)
                {
                    part.SecondaryLayout = FindShape(shapes, part.SecondaryLayoutName);
                    part.SecondaryBarChoice = FindItem(part.SecondaryLayout, part.SecondaryBarName);
                    part.HookType = FindAngle(angles, part.SecondaryHookName, angles[0]);
                    part.SecondaryLayoutName = part.SecondaryLayout.GetName();
                    part.SecondaryBarName = part.SecondaryBarChoice.GetBar().GetName();
                    part.SecondaryHookName = part.HookType.GetName();
                }
            }
        }

        /// <summary>
        /// The catalog's bar type of the given name; the first when none has it.
        /// </summary>
        private static BarBendingShape FindShape(ReadOnlyCollection<BarBendingShape> shapes, string name)
        {
            foreach (BarBendingShape shape in shapes)
                if (shape.GetName() == name && shape.GetItems().Count > 0) return shape;
            return shapes[0];
        }

        /// <summary>
        /// The bar type's item of the given steel; the first when none has it.
        /// </summary>
        private static BarItem FindItem(BarBendingShape shape, string steel)
        {
            foreach (BarItem item in shape.GetItems())
                if (item.GetBar().GetName() == steel) return item;
            return shape.GetItem(0);
        }

        /// <summary>
        /// The catalog's hook entry of the given name; the given default when none has it (or no
        /// name is given).
        /// </summary>
        private static Geometry.PolarSegment FindAngle(ReadOnlyCollection<Geometry.PolarSegment> angles, string name, Geometry.PolarSegment fallback)
        {
            foreach (Geometry.PolarSegment angle in angles)
                if (!string.IsNullOrEmpty(name) && angle.GetName() == name) return angle;
            return fallback;
        }

        public override void OnSetData()
        {
            base.OnSetData();
            if (ThisApplication.Context2.Product.Type == REXInterfaceType.SOLRADEX) geometryPanel.SaveToModel();
            else footingSpreadControl.SaveCheckedState();
            stirrupControl.SaveData();
        }

        public override void OnRun()
        {
            base.OnRun();
            if (extensionHandler != null) extensionHandler.OnRun();
        }

        public override void OnDataLoaded(bool Result)
        {
            base.OnDataLoaded(Result);
            if (extensionHandler != null) extensionHandler.OnDataLoaded(Result);
        }

        public override bool OnClear(out bool Implemented)
        {
            Implemented = extensionHandler != null;
            return extensionHandler == null || extensionHandler.OnClear();
        }

        /// <summary>
        /// The module's text of the given name; empty when it has none.
        /// </summary>
        public override string OnGetText(string Name)
        {
            return Texts.Manager.GetString(Name, Texts.Culture) ?? "";
        }

        public override REXExtensionForm GetForm()
        {
            if (mainForm == null) mainForm = new REX.DReinfFootingSpread.Resources.Dialogs.MainForm(this);
            return mainForm;
        }

        /// <summary>
        /// The control the engine puts in the main form's MainPanel: page toolbox, page containers,
        /// menu, tool bars and status bar.
        /// </summary>
        public override REXExtensionControl GetControl()
        {
            if (mainControl == null) mainControl = new REX.DReinfFootingSpread.Resources.Dialogs.MainControl(this);
            return mainControl;
        }

        public override REXResults GetResults()
        {
            return results;
        }

        #endregion

        #region Data and model

        public new FootingReinforcementData GetData()
        {
            return data;
        }

        public FootingReinforcementData GetFootingData()
        {
            return data;
        }

        public FootingReinforcementData GetReinforcementData()
        {
            return data;
        }

        public RebarLayout GetCurrentExtensionDataObject()
        {
            return data;
        }

        public DataConfiguration GetDataConfiguration()
        {
            return dataConfiguration;
        }

        public ReinforcementSync GetReinforcementSync()
        {
            return reinforcementSync;
        }

        /// <summary>
        /// The geometry as entered on the geometry page, for the validity check before a run.
        /// </summary>
        public DataGeometry GetGeometryState()
        {
            return data.Geometry;
        }

        /// <summary>
        /// The host handler chosen in OnCreate; null until then, and on hosts with no handler.
        /// </summary>
        public IExportCommand GetFootingExtension()
        {
            return extensionHandler;
        }

        #endregion

        #region Pages

        public ReinforcementDataPanel GetBottomBarsPanel()
        {
            return bottomBarsPanel;
        }

        public ReinforcementDataPanel GetTopBarsPanel()
        {
            return topBarsPanel;
        }

        public ReinforcementDataPanel GetDowelsPanel()
        {
            return dowelsPanel;
        }

        public ReinforcementDataPanel GetReinforcementPanel()
        {
            return reinforcementPanel;
        }

        /// <summary>
        /// Shows or hides the bar database page (L6); the state is kept for a layout built later.
        /// </summary>
        public void OpenDatabasePanel(bool open)
        {
            databasePanelOpen = open;
            REXLayoutItem item = Layout == null ? null : Layout.GetItem("L6");
            if (item != null)
            {
                item.Visible = open;
                Layout.Setup();
            }
        }

        #endregion

        #region Bar settings

        /// <summary>
        /// True when the bars were read from the analysis program or the drawing and are kept as
        /// they are; the next run then replaces the hosted rebars by the read ones.
        /// </summary>
        public void SetBarsAuto(bool auto)
        {
            barsAuto = auto;
        }

        public bool IsBarsAuto()
        {
            return barsAuto;
        }

        /// <summary>
        /// The bar entries the data holds (standard bars and stirrup ties).
        /// </summary>
        public List<FootingReinforcementData.BarEntry> GetBarSettings()
        {
            return data.Entries.Items;
        }

        /// <summary>
        /// Takes the given bar entries as the footing's bars and shows them on the database page.
        /// </summary>
        public void ApplyBarSettings(List<FootingReinforcementData.BarEntry> entries)
        {
            if (!ReferenceEquals(entries, data.Entries.Items))
            {
                data.Entries.Items.Clear();
                data.Entries.Items.AddRange(entries);
            }
            data.SetNeedsRebarUpdate(true);
            if (reinforcementPanel != null) reinforcementPanel.LoadFromModel();
        }

        #endregion

        #region Errors

        /// <summary>
        /// Records the messages of a report (one per line) at warning level.
        /// </summary>
        public void RebarReport(string report)
        {
            if (string.IsNullOrEmpty(report)) return;
            foreach (string line in report.Split('\n'))
                if (line.Trim().Length > 0) AddError(line.Trim(), REXErrorLevel.Warning);
        }

        public void RebarReport(string message, REXErrorLevel level)
        {
            AddError(message, level);
        }

        public void AddError(string message, REXErrorLevel level)
        {
            this.System.SystemBase.Errors.AddError("MyError", message, null, level);
        }

        /// <summary>
        /// Records the error; at level Error it is also shown in a message box and the errors
        /// dialog is suppressed. An empty message at a lower level also suppresses it.
        /// </summary>
        public void ReportError(string message, REXErrorLevel level)
        {
            if (ExtensionContext.Control.NoUI) return;
            this.System.SystemBase.Errors.AddError("MyError", message, null, level);
            if (level == REXErrorLevel.Error)
            {
                global::System.Windows.Forms.MessageBox.Show(GetWindowForParent(), message, Texts.ModuleDescriptionText(), global::System.Windows.Forms.MessageBoxButtons.OK);
                ExtensionContext.Control.ShowErrorsDialog = false;
            }
            else if (message == "") ExtensionContext.Control.ShowErrorsDialog = false;
        }

        /// <summary>
        /// After the footing's data was loaded from the analysis program, takes the transverse
        /// bars (stirrups and ties) placed there into the secondary set, in the footing's frame.
        /// </summary>
        public static void ApplyReinforcementData(ExtensionHost host, RobotFootingExport.RobotFootingBuilder builder, DataGeometry geometry, ref SecondaryBarSet bars)
        {
            bsf.RCFoot foot = builder.GetSelectedFooting();
            if (foot == null) return;
            butl.RCReinforcement reinforcement = (butl.RCReinforcement)foot.Reinforcement;
            List<RobotFootingExport.RobotBar> read = new RobotFootingExport.RobotBarReader().ReadBars(reinforcement, reinforcement.Bars, null);
            foreach (RobotFootingExport.RobotBar bar in read)
            {
                if (bar.GetBarType() != butl.IRCBarType.I_RCBT_TRANSVERSAL) continue;
                HookParametersRecord record = new HookParametersRecord();
                record.Points = (double[])bar.Points.Clone();
                record.PointCount = record.Points.Length / 3;
                record.InitialPointCount = record.PointCount;
                record.InitialPoints = (double[])record.Points.Clone();
                record.Diameter = bar.Diameter;
                record.IsClosed = true;
                bars.BarItemsList().Add(new RebarBar(record));
                bars.HookItemsList().Add(new CurveEntry());
            }
            bars.SetDataEnabled(bars.BarItemsList().Count > 0);
        }

        /// <summary>
        /// Asks whether to load data the footing carries that this version cannot take as it is.
        /// True only when the user cancels (a fatal error is then recorded); always false without
        /// a user interface.
        /// </summary>
        public bool ConfirmNewerDataLoad()
        {
            if (ExtensionContext.Control.NoUI) return false;
            string message = this.System.SystemMessage(REXSystem.SystemMesageType.NewerExtensionData);
            if (global::System.Windows.Forms.MessageBox.Show(GetWindowForParent(), message, Texts.ModuleDescriptionText(),
                global::System.Windows.Forms.MessageBoxButtons.OKCancel) == global::System.Windows.Forms.DialogResult.Cancel)
            {
                this.System.SystemBase.Errors.AddError("MyErrorSerializable", message, null, REXErrorLevel.Fatal);
                ExtensionContext.Control.ShowErrorsDialog = false;
                return true;
            }
            return false;
        }

        #endregion
    }
}
