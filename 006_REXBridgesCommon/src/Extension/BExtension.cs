/*
 * Base class for bridge extensions on the REX framework. It creates the shared bridge services
 * once in OnInitialize. It then forwards each lifecycle callback both to a virtual bridge-level
 * step and to an IBDataExtension object from NewExtension, which ExtensionCivil and ExtensionRevit
 * cast to product-specific types. Derived classes supply the data, factory and extension objects
 * through the abstract New methods. Road, Bridge and the bridge events all read or write through
 * the data object, so OnInitialize must run before the other callbacks dereference it. Images
 * loaded from disk are cached by path and disposed when the extension closes.
 */
namespace REX.Bridges.Common.Extension
{
    using Autodesk.REX.Common;
    using REX.Bridges.Common.Bridge;
    using REX.Bridges.Common.Extension.Civil3D;
    using REX.Bridges.Common.Extension.Revit;
    using REX.Bridges.Common.Geometry;
    using REX.Bridges.Common.Resources.Dialogs;
    using REX.Bridges.Common.Resources.Dialogs.Common;
    using REX.Bridges.Common.Utilities;
    using REX.Common;
    using RoadDataModel.Common;
    using RoadDataModel.Road;
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Drawing;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;

    public abstract class BExtension :
        REXExtension
    {
        private BData dataRef;
        private BResults results;
        private BExtensionErrors errors;
        private IBDataExtension extensionRef;
        private BFactory factory;
        private ReadOnlyCollection<REXLayoutItem> layoutItems;
        private BExtensionProgressBridge progressBridge;
        private string tempPath;
        private BExtensionTransaction transaction;
        private BExtensionUnitsBridge unitsBridge;
        private BExtensionControlsBridge controlsBridge;
        private BExtensionSettings extensionSettings;
        private Assembly extensionAssembly;
        private Type bridgeType;
        private Dictionary<string, Image> images;

        protected BExtension(REXApplication application)
            : base(application)
        {
            // CrossectionCodes is a static member of BExtensionSettings, so clearing it here drops
            // codes left by any earlier extension instance before this one starts.
            BExtensionSettings.CrossectionCodes.Clear();
        }

        /// <summary>
        /// Called from OnInitializeBridge only when no data exists yet. Data, Road, Bridge and the
        /// bridge events all go through its result.
        /// </summary>
        protected abstract BData NewData();
        protected virtual BData DataRef
        {
            get { return this.dataRef; }
        }
        public virtual BData Data
        {
            get { return this.DataRef; }
        }

        protected abstract BFactory NewFactory();
        public virtual BFactory Factory
        {
            get { return this.factory; }
        }

        protected abstract IBDataExtension NewExtension();
        protected virtual IBDataExtension ExtensionRef
        {
            get { return this.extensionRef; }
        }
        /// <summary>
        /// Null while no extension object exists, as before OnInitialize has run.
        /// </summary>
        public virtual IBData ExtensionData
        {
            get
            {
                if (this.ExtensionRef != null)
                {
                    return this.ExtensionRef.Data;
                }
                else
                {
                    return null;
                }
            }
        }
        /// <summary>
        /// Null unless the extension object is a BExtensionCivil3D.
        /// </summary>
        public virtual BExtensionCivil3D ExtensionCivil
        {
            get { return this.ExtensionRef as BExtensionCivil3D; }
        }
        /// <summary>
        /// Null unless the extension object is a BExtensionRevit. OnRun and OnClose use it to wrap
        /// the extension call with the Before and After hooks.
        /// </summary>
        public virtual BExtensionRevit ExtensionRevit
        {
            get { return this.extensionRef as BExtensionRevit; }
        }
        
        public virtual ReadOnlyCollection<REXLayoutItem> LayoutItems
        {
            get
            {
                // Rebuilt whenever the cached list size differs from the layout count, so layout
                // items added or removed after the first read are picked up. The items are found
                // by scanning the main control.
                if (this.layoutItems == null || this.layoutItems.Count != this.Layout.Count)
                {
                    var collection = new List<REXLayoutItem>(
                        BExtensionMainControl.FindLayoutItems(this.GetMainControl())
                    );
                    this.layoutItems = collection.AsReadOnly();
                }

                return this.layoutItems;
            }
        }

        public virtual BExtensionProgressBridge ProgressBridge
        {
            get { return this.progressBridge; }
        }

        public virtual string TempPath
        {
            get
            {
                // On each read the directory is created again if it has been removed, so callers
                // can write into it without checking. An empty path is returned unchanged.
                if (!String.IsNullOrEmpty(this.tempPath) && !Directory.Exists(this.tempPath))
                {
                    Directory.CreateDirectory(this.tempPath);
                }

                return this.tempPath;
            }
        }

        public virtual BExtensionTransaction Transaction
        {
            get { return this.transaction; }
        }

        public virtual BExtensionUnitsBridge UnitsBridge
        {
            get { return this.unitsBridge; }
        }

        public virtual BExtensionControlsBridge ControlsBridge
        { 
            get { return this.controlsBridge; }
        }
        
        public virtual bool IsBridgeExtension
        {
            get { return true; }
        }

        public virtual REXInterfaceType ProductType
        {
            get { return this.Context.Product.Type; }
        }

        protected virtual BExtensionSettings ExtensionSettingsRef
        {
            get { return this.extensionSettings; }
        }

        public virtual BExtensionSettings ExtensionSettings
        {
            get { return this.ExtensionSettingsRef; }
        }

        public override bool OnInitialize()
        {
            // Both the base initializer and the bridge initializer run before either result is
            // checked, so the bridge services exist even when the base reports failure.
            bool isOk = base.OnInitialize();
            bool bridgeIsOk = this.OnInitializeBridge();

            // The extension object is initialized after OnInitializeBridge because that method
            // creates it. If its initialization fails, the method returns false at once.
            if (this.ExtensionRef != null && !this.ExtensionRef.OnInitialize())
            {
                return false;
            }

            return isOk & bridgeIsOk;
        }

        protected virtual bool OnInitializeBridge()
        {
            // Only set when no path exists yet. The path combines the system temp folder, a
            // Bridges subfolder and a timestamp to the second, so each session gets its own
            // folder.
            if (String.IsNullOrEmpty(this.TempPath))
            {
                this.tempPath = Path.GetTempPath() + @"\Bridges\" + DateTime.Now.ToString("yyyy-MM-dd HH.mm.ss");
            }

            // Runs on every initialization, unlike the guarded creations below.
            BComparer.Initialize(this);

            // Each service is created only when missing, so a repeated OnInitialize keeps the
            // existing objects and their state. NewData runs after the extension object and the
            // settings exist, so overrides of NewData can already use them.
            if (this.Errors == null)
            {
                this.errors = new BExtensionErrors(this);
            }

            if (this.ProgressBridge == null)
            {
                this.progressBridge = new BExtensionProgressBridge(this);
            }

            if (this.Transaction == null)
            {
                this.transaction = new BExtensionTransaction(this);
            }

            if (this.ExtensionRef == null)
            {
                this.extensionRef = this.NewExtension();
            }

            if (this.unitsBridge == null)
            {
                this.unitsBridge = this.NewUnitsBridge();
            }

            if (this.ExtensionSettingsRef == null)
            {
                this.extensionSettings = this.NewSettings();
            }

            if (this.Data == null)
            {
                this.dataRef = this.NewData();
            }

            if (this.Factory == null)
            {
                this.factory = this.NewFactory();
            }

            if (this.ResultsRef == null)
            {
                this.results = this.NewResults();
            }

            if (this.ControlsBridge == null)
            {
                this.controlsBridge = this.NewControlsBridge();
            }

            return true;
        }

        public override void OnCreate()
        {
            // Unlike the other forwarded callbacks, here the extension object runs before the
            // bridge step.
            base.OnCreate();

            // Extension
            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnCreate();
            }

            // Bridge
            this.OnCreateBridge();
        }

        protected virtual void OnCreateBridge()
        {
            // This branch applies only when a run context is set and it is a coordinator load or
            // save. A missing road is then replaced by the default road part, and a bridge is
            // built with notifyParameterValueChanged false.
            if (!String.IsNullOrEmpty(this.ExtensionContext.Control.RunContext))
            {
                if (this.ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.DataLoadFromCoordinator
                    || this.ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.DataSaveToCoordinator)
                {
                    if (this.Road == null)
                    {
                        this.Data.Road = LandXMLProject.GetDefaultRoadPart();
                    }

                    this.Bridge = this.NewBridge(false);
                }
            }

            if (this.IsBridgeExtension)
            {
                if (this.ProductType == REXInterfaceType.Revit)
                {
                    // Under Revit the data is deserialized with the RoadAnbrinoZaFile
                    // serialization type before the road check, so the road can come from that
                    // data.
                    this.Data.Deserialize(BDataSerializationType.RoadAnbrinoZaFile);
                }

                // Without a road the error is recorded and creation stops. No bridge is built, and
                // the debug error display at the end is skipped.
                if (this.Road == null)
                {
                    this.Errors.AddExtensionStartedWithoutAnyRoadObjectSelected();
                    return;
                }
                
                // Pending warnings are shown once and then dropped, so they do not count against
                // the Errors.Count == 0 check below. Errors at other levels stay.
                if (this.Errors.get_Count(REXErrorLevel.Warning) > 0)
                {
                    this.Errors.Show();
                    this.Errors.Clear(REXErrorLevel.Warning);
                }
                
                // A missing bridge is built with notifications on, except during a soft reset.
                if (this.Bridge == null && !this.IsClearing)
                {
                    this.Bridge = this.NewBridge();
                    this.Bridge.BridgeProduct.CanRefresh();
                }
                else if (this.Bridge != null && this.Errors.Count == 0)
                {
                    // An existing bridge is reused only when no errors are pending. If its runtime
                    // type differs from BridgeType, an error naming the bridge's assembly is
                    // added. Otherwise the bridge is refreshed when its product allows it.
                    Type bridgeType = this.Bridge.GetType();
                    string assemblyName = bridgeType.Assembly.GetName().Name;

                    if (bridgeType != this.BridgeType)
                    {
                        this.Errors.AdbrinoZaCreatedByAnotherExtension(assemblyName);
                    }
                    else if (!this.IsClearing && this.Bridge.BridgeProduct.CanRefresh())
                    {
                        this.Bridge.BridgeProduct.Refresh();
                    }
                }
            }

            // In debug mode, when Errors.Is is true, the collected errors are shown and then all
            // cleared.
            if (this.Debug && this.Errors.Is)
            {
                this.Errors.Show();
                this.Errors.Clear();
            }
        }

        public override void OnCreateLayout()
        {
            // Here the bridge step runs before the extension object, so the controls bridge is
            // initialized before any product-specific layout code runs.
            base.OnCreateLayout();

            this.OnCreateLayoutBridge();

            // Extension
            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnCreateLayout();
            }
        }

        protected virtual void OnCreateLayoutBridge()
        {
            this.System.SetCaption();

            if (this.ControlsBridge != null)
            {
                this.ControlsBridge.Initialize();
            }
        }

        public override void OnSetDialogs()
        {
            base.OnSetDialogs();

            this.OnSetDialogsBridge();

            // Extension
            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnSetDialogs();
            }
        }

        protected virtual void OnSetDialogsBridge()
        {
            this.Data.SetDialogs();
        }

        public override void OnSetData()
        {
            base.OnSetData();

            this.OnSetDataBridge();

            // Extension
            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnSetData();
            }
        }

        protected virtual void OnSetDataBridge()
        {
        }

        public override bool OnDataLoad()
        {
            // Set for the duration of a menu-triggered load. OnDataLoaded resets it whatever the
            // Result, and OnDataSave and OnDataSaved pair the same way.
            this.Data.SerializationFromMenu = true;

            return true;
        }

        public override void OnDataLoaded(bool Result)
        {
            this.Data.SerializationFromMenu = false;
        }

        public override bool OnDataSave()
        {
            this.Data.SerializationFromMenu = true;

            return true;
        }

        public override void OnDataSaved(bool Result)
        {
            this.Data.SerializationFromMenu = false;
        }

        public override bool OnClear(out bool Implemented)
        {
            // Reports the clear as handled only for bridge extensions, which then delete the
            // bridge from the data. The method returns true in both cases.
            Implemented = false;

            if (this.IsBridgeExtension)
            {
                Implemented = true;

                this.Data.DeleteBridge();
            }

            return true;
        }

        public override bool OnLoadTemplate()
        {
            return true;
        }

        public override bool OnSaveTemplate()
        {
            return true;
        }

        public override bool OnCanRun()
        {
            bool isOk = base.OnCanRun();

            // Bridge validation is skipped when there is no layout or during a soft reset. The
            // extension object's check is always combined in.
            if (this.Layout.Count > 0 && !this.IsClearing)
            {
                isOk &= this.OnCanRunBridge();
            }

            // Extension
            if (this.ExtensionRef != null)
            {
                isOk &= this.ExtensionRef.OnCanRun();
            }

            return isOk;
        }

        protected virtual bool OnCanRunBridge()
        {
            if (this.IsBridgeExtension)
            {
                // Bridge must be non-null here, since it is dereferenced without a check. It is
                // recalculated first so that validation sees current values.
                BBridge bridge = this.Bridge;

                bridge.CalculateBridge();

                bool isOk = true;

                if (!bridge.ValidateBridge())
                {
                    isOk = false;

                    // On failure all earlier errors are replaced by the bridge's element messages,
                    // each at Critical level, and the run check fails.
                    this.Errors.Clear();

                    foreach (BElementMessage message in bridge.ElementMessages.Messages)
                    {
                        this.Errors.Add(message.Message, message.Text, message.Element, REXErrorLevel.Critical);
                    }
                }

                return isOk;
            }

            return true;
        }

        public override void OnRun()
        {
            base.OnRun();

            this.OnRunBridge();
            
            // Extension
            if (this.ExtensionRef != null)
            {
                // Revit
                if (this.ExtensionRevit != null)
                {
                    this.ExtensionRevit.BeforeOnRun();
                }

                // The Revit BeforeOnRun and AfterOnRun hooks wrap only the extension object's
                // OnRun, which runs after the window has been hidden.
                this.ExtensionRef.OnRun();

                // Revit
                if (this.ExtensionRevit != null)
                {
                    this.ExtensionRevit.AfterOnRun();
                }
            }
        }
        
        protected virtual void OnRunBridge()
        {
            // Hides the extension form and calls ActivateMainWindow(false) before the extension
            // object runs.
            Form form = this.GetForm();
            form.Hide();
            REXLibrary.ActivateMainWindow(false);
        }

        public override bool OnCanClose(REXCanCloseType Type)
        {
            // The extension object is asked before the base class. Both answers are combined, so
            // any false makes the result false.
            bool isOk = true;

            if (this.ExtensionRef != null)
            {
                isOk &= this.ExtensionRef.OnCanClose(Type);
            }

            isOk &= base.OnCanClose(Type);

            return isOk;
        }

        public override void OnClose()
        {
            base.OnClose();

            var form = this.GetForm();
            REXLibrary.ActivateMainWindow(false);
            form.Hide();
            
            // Extension
            if (this.ExtensionRef != null)
            {
                // Revit
                if (this.ExtensionRevit != null)
                {
                    this.ExtensionRevit.BeforeOnClose();
                }

                this.ExtensionRef.OnClose();

                // Revit
                if (this.ExtensionRevit != null)
                {
                    this.ExtensionRevit.AfterOnClose();
                }
            }

            // It is better to close extension forms at the end
            this.OnCloseBridge();

            // Disposes every cached image as the last close step. GetImage loads from disk again
            // after this.
            this.ClearImages();
        }

        protected virtual void OnCloseBridge()
        {
            this.Progress.Hide();

            // With debug on and the debug form visible, the form is hidden and then shown again
            // modally. ShowDialog blocks the close until the user dismisses it.
            if (this.IsBridgeExtension && this.Debug && this.DebugFormVisible)
            {
                this.ControlsBridge.DebugExtensionForm.Hide();
                REXLibrary.ActivateMainWindow(true);
                this.ControlsBridge.DebugExtensionForm.ShowDialog();
            }
        }

        public override void OnShowResults()
        {
            base.OnShowResults();

            this.OnShowResultsBridge();

            // Extension
            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnShowResults();
            }
        }

        protected virtual void OnShowResultsBridge()
        {
        }

        // Bridge
        public virtual RoadPart Road
        {
            // Road and Bridge read and write through Data, so they throw a NullReferenceException
            // while Data is null, before OnInitialize.
            get { return this.Data.Road; }
        }

        public virtual BBridge Bridge
        {
            get { return this.Data.Bridge; }
            protected set { this.Data.Bridge = value; }
        }

        /// <summary>
        /// Subscriptions are stored on the data object rather than on the extension.
        /// </summary>
        public event EventHandler BridgeChanged
        {
            add { this.Data.BridgeChanged += value; }
            remove { this.Data.BridgeChanged -= value; }
        }
        public event EventHandler BridgeChanging
        {
            add { this.Data.BridgeChanging += value; }
            remove { this.Data.BridgeChanging -= value; }
        }
        
        public virtual bool Debug
        {
            get
            {
                // False while the settings are not created.
                bool isDebug = false;

                if (this.ExtensionSettings != null)
                {
                    isDebug = this.ExtensionSettings.Debug;
                }

                return isDebug;
            }
        }

        public virtual bool DebugFormVisible
        {
            get
            {
                bool isVisible = this.ControlsBridge != null
                    && this.ControlsBridge.DebugExtensionForm != null
                    && this.ControlsBridge.DebugExtensionForm.Visible;

                return isVisible;
            }
        }

        protected virtual Assembly ExtensionAssembly
        {
            get
            {
                // Cached only once a lookup finds an assembly. A null result is looked up again on
                // the next read, and BridgeType caches the same way.
                if (this.extensionAssembly == null)
	            {
                    this.extensionAssembly = this.FindExtensionAssembly();
	            }

                return this.extensionAssembly;
            }
        }

        protected virtual Assembly FindExtensionAssembly()
        {
            // Returns the first loaded assembly whose simple name equals the extension's name, or
            // null if none is loaded.
            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();

            foreach (Assembly assembly in assemblies)
            {
                if (assembly.GetName().Name == this.Context.Extension.Name)
                {
                    return assembly;
                }
            }

            return null;
        }

        public virtual Type BridgeType
        {
            get
            {
                if (this.bridgeType == null)
                {
                    this.bridgeType = this.FinbrinoZaType();
                }

                return this.bridgeType;
            }
        }

        protected virtual Type FinbrinoZaType()
        {
            // Returns the type from the first BridgeClassAttribute on the extension assembly, or
            // null when the assembly or the attribute is absent. OnCreateBridge compares an
            // existing bridge's type with it.
            if (this.ExtensionAssembly != null)
            {
                var attributes = this.ExtensionAssembly.GetCustomAttributes(false);

                foreach (object attribute in attributes)
                {
                    BridgeClassAttribute bridgeClass = attribute as BridgeClassAttribute;

                    if (bridgeClass != null)
                    {
                        return bridgeClass.BridgeClassType;
                    }
                }
            }

            return null;
        }
        
        public virtual bool IsClearing
        {
            get
            {
                // A soft reset counts as clearing. During one, OnCreateBridge builds no new bridge
                // or refresh, and OnCanRun skips bridge validation.
                var isClearing = this.ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.SoftReset;

                return isClearing;
            }
        }
        
        public virtual string GetExtensionDescription()
        {
            string description = BEx.AsString(this.ThisContext.Extension.References["REX_ModuleDescription"]);

            return description;
        }

        protected virtual Dictionary<string, Image> ImagesCore
        {
            get
            {
                if (this.images == null)
                {
                    this.images = new Dictionary<string, Image>();
                }

                return this.images;
            }
        }

        public virtual Image GetImage(string imagePath)
        {
            Image image = null;

            // A cache hit returns the same Image instance for a path. On a miss the path is tried
            // as given, then with .png, .jpg, .jpeg and .bmp appended, in that order. For example,
            // "icons/deck" loads "icons/deck.png" when the bare path is missing and caches it
            // under "icons/deck". Paths with no file return null and are not cached, so they are
            // searched again on the next call.
            if (this.ImagesCore.ContainsKey(imagePath))
            {
                image = this.ImagesCore[imagePath];
            }
            else 
            {
                if (File.Exists(imagePath))
                {
                    image = Image.FromFile(imagePath);
                }
                else if (File.Exists(imagePath + ".png"))
                {
                    image = Image.FromFile(imagePath + ".png");
                }
                else if (File.Exists(imagePath + ".jpg"))
                {
                    image = Image.FromFile(imagePath + ".jpg");
                }
                else if (File.Exists(imagePath + ".jpeg"))
                {
                    image = Image.FromFile(imagePath + ".jpeg");
                }
                else if (File.Exists(imagePath + ".bmp"))
                {
                    image = Image.FromFile(imagePath + ".bmp");
                }

                if (image != null)
                {
                    this.ImagesCore.Add(imagePath, image);
                }
            }

            return image;
        }

        public virtual void ClearImages()
        {
            // Each image is disposed inside its own try, so a failure on one image does not stop
            // the rest. The cache is then emptied.
            foreach (Image image in this.ImagesCore.Values)
            {
                try
                {
                    image.Dispose();
                }
                catch (Exception ex)
                {
                    Type exType = ex.GetType();
                }
            }

            this.ImagesCore.Clear();
        }

        // REXExtension
        public override void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
            base.OnActivateLayout(LItem, Activate);

            // On activation the controls bridge is told the current layout item.
            if (Activate && this.ControlsBridge != null)
            {
                this.ControlsBridge.SetSelected(this.Layout.Current);
            }

            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnActivateLayout(LItem, Activate);
            }
        }

        public override void OnErrorSelected(REXErrorsEventArgs e)
        {
            base.OnErrorSelected(e);

            // The error tag may be a control or an IBParameter that supplies its control. The
            // layout holding that control is then activated, its tab is selected and the control
            // is focused. Any other tag only reaches the extension object.
            Control control = e.Tag as Control;

            if (control == null && e.Tag is IBParameter) 
            {
                control = (e.Tag as IBParameter).GetControl();
            }

            if (control != null && this.ActivateLayout(control))
            {
                BTabPanel tabPanel = BExtensionControl.FindParent<BTabPanel>(control);

                if (tabPanel != null)
                {
                    tabPanel.SelectTab(control);
                }

                control.Focus();
            }

            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnErrorSelected(e);
            }
        }

        public override void OnPreferencesChanged()
        {
            // BeforeParamsChange and AfterParamsChange bracket both the base handling and the
            // extension object's handling.
            this.DFM.BeforeParamsChange();

            base.OnPreferencesChanged();

            if (this.ExtensionRef != null)
            {
                this.ExtensionRef.OnPreferencesChanged();
            }

            this.DFM.AfterParamsChange();
        }

        public override string OnGetText(string Name)
        {
            // Only the extension object supplies text. Null or empty text becomes null, and the
            // base class is never asked.
            if (this.ExtensionRef != null)
            {
                string text = this.ExtensionRef.OnGetText(Name);

                if (!String.IsNullOrEmpty(text))
                {
                    return text;
                }
            }

            return null;
        }

        public override object OnCommand(ref REXCommand CommandStruct)
        {
            object result = null;

            // The extension object handles the command first, and the base class only when that
            // returns null. OnEvent follows the same rule.
            if (this.ExtensionRef != null)
            {
                result = this.ExtensionRef.OnCommand(ref CommandStruct);
            }

            return result != null ? result : base.OnCommand(ref CommandStruct);
        }

        public override object OnEvent(ref REXEvent EventStruct)
        {
            object result = null;

            if (this.ExtensionRef != null)
            {
                result = this.ExtensionRef.OnEvent(ref EventStruct);
            }

            return result != null ? result : base.OnEvent(ref EventStruct);
        }

        public override REXData GetData()
        {
            return this.DataRef;
        }

        public override REXResults GetResults()
        {
            return this.ResultsRef;
        }

        public virtual BExtensionMainControl GetMainControl()
        {
            // Null when the control is not a BExtensionMainControl.
            BExtensionMainControl control = this.GetControl() as BExtensionMainControl;

            return control;
        }

        public virtual bool ActivateLayout(Control control)
        {
            REXLayoutItem selectedLayoutItem = null;

            // Takes the first layout item whose dialog or view holds the control as a direct
            // child. The layout is selected only if OnCanActivateLayout allows it; otherwise the
            // method returns false.
            foreach (REXLayoutItem layoutItem in this.LayoutItems)
            {
                if (layoutItem.Dialog != null && layoutItem.Dialog.Controls.Contains(control))
                {
                    selectedLayoutItem = layoutItem;
                    break;
                }

                if (layoutItem.View != null && layoutItem.View.Controls.Contains(control))
                {
                    selectedLayoutItem = layoutItem;
                    break;
                }
            }

            if (selectedLayoutItem == null || !this.OnCanActivateLayout(selectedLayoutItem))
            {
                return false;
            }

            this.Layout.Select(selectedLayoutItem);

            return true;
        }

        public override REXExtensionSettings GetSettings()
        {
            // Creates the settings on demand when they are asked for before OnInitializeBridge,
            // which then keeps this instance.
            if (this.ExtensionSettingsRef == null)
            {
                this.extensionSettings = this.NewSettings();
            }

            return this.ExtensionSettingsRef;
        }

        protected virtual BExtensionSettings NewSettings()
        {
            return new BExtensionSettings(this);
        }

        protected virtual BResults NewResults()
        {
            return new BResults(this);
        }
        protected virtual BResults ResultsRef
        {
            get { return this.results; }
        }
        protected virtual BExtensionControlsBridge NewControlsBridge()
        {
            return new BExtensionControlsBridge(this);
        }
        protected virtual BExtensionUnitsBridge NewUnitsBridge()
        {
            return new BExtensionUnitsBridge(this);
        }

        public virtual BExtensionErrors Errors
        {
            get { return this.errors; }
        }

        /// <summary>
        /// Returns null unless a derived class overrides it. notifyParameterValueChanged is false
        /// for coordinator load or save and true when called through the parameterless NewBridge.
        /// </summary>
        public virtual BBridge NewBridge(bool notifyParameterValueChanged)
        {
            return null;
        }

        public override string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            // Data of a serialization type that includes CommonName is kept under the shared
            // common name.
            if (nameContext == REXExtensionNameContext.DataSerialization && BEx.Contains(this.Data.DataSerializationType, BDataSerializationTypes.CommonName))
            {
                return "REX.Bridges.Common";
            }

            string name = this.ThisContext.Extension.Name;

            if (!String.IsNullOrEmpty(name))
            {
                // A trailing x64 or X64 is cut off. For example, "BridgeX64" becomes "Bridge".
                if (name.EndsWith("x64") || name.EndsWith("X64"))
                {
                    name = name.Substring(0, name.Length - 3);
                }
            }

            return name;
        }

        protected virtual BBridge NewBridge()
        {
            BBridge bridge = this.NewBridge(true);

            return bridge;
        }

        public virtual bool MenuStripMerge(MenuStrip mergeMenuStrip)
        {
            // Finds the menu strip named REXUI.NameMenu anywhere under the extension control.
            // Indexing [0] throws if there is none. AllowMerge is set on the target before
            // merging.
            MenuStrip menuStrip = (MenuStrip)this.GetControl().Controls.Find(REXUI.NameMenu, true)[0];
            menuStrip.AllowMerge = true;
            bool isOk = ToolStripManager.Merge(mergeMenuStrip, menuStrip);

            return isOk;
        }

        public virtual bool MenuStripUnmerge(MenuStrip unmergeMenuStrip)
        {
            MenuStrip menuStrip = (MenuStrip)this.GetControl().Controls.Find(REXUI.NameMenu, true)[0];
            // Reverts a merge of the given strip into the same menu strip that MenuStripMerge
            // uses.
            bool isOk = ToolStripManager.RevertMerge(unmergeMenuStrip, menuStrip);

            return isOk;
        }
    }
}
