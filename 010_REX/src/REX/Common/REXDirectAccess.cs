/*
 * Prepares the context an extension run receives, and supplies the base class through which an
 * extension is created, set up, run and closed. REXDirectAccess fills engine-level control values,
 * and REXDirectRevitAccess adds the Revit command data, element set, message, product version,
 * edition name and unit system to the product part of the context. REXExtension owns the system,
 * UI, layout, data and results objects. Create builds them, Setup builds the interface once, Run
 * pushes data and dispatches to clear, template save or calculation, and Command routes host
 * requests into these steps. Errors collected in the shared error list decide whether create, run
 * and close succeed.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Reflection;
using System.IO;

using Microsoft.Win32;

using Autodesk.REX.Common;

using Autodesk.Revit;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using RexConfiguration;
using RexExtensionHelpers;
using ToolStripTools;
using PlatformUtilities;

namespace REX.Common
{
    /// <summary>
    /// Fills the control fields of a context that do not depend on the host product.
    /// </summary>
    public class REXDirectAccess
    {
        /// <summary>
        /// Sets the engine version to the service name and clears Parent, so no owner window is
        /// preset in this context.
        /// </summary>
        public void PresetContext(ref REXContext Context)
        {
            Context.Control.EngineVersion = RexConstants.GetServiceName();
            Context.Control.Parent = null;
        }
    }

    public class REXDirectRevitAccess : REXDirectAccess
    {
        /// <summary>
        /// Matching is case-insensitive because both sides are lowercased, and the checks run in
        /// the order Structure, Architecture, MEP with the first hit winning. For example, "Revit
        /// MEP Suite" gives "MEP", and a name containing both "structure" and "mep" gives
        /// "Structure". A name matching none of the three gives an empty string, and a null name
        /// throws at ToLower.
        /// </summary>
        public static string GetRevitSubName(string VersionName)
        {
            string VersionNameLow;
            VersionNameLow = VersionName.ToLower();
            if (VersionNameLow.Contains("Structure".ToLower()))
                return "Structure";
            if (VersionNameLow.Contains("Architecture".ToLower()))
                return "Architecture";
            if (VersionNameLow.Contains("MEP".ToLower()))
                return "MEP";
            return "";
        }
        
        /// <summary>
        /// Uses the running application's VersionName.
        /// </summary>
        public static string GetRevitSubName(Autodesk.Revit.ApplicationServices.Application RevitApp)
        {
            return GetRevitSubName(RevitApp.VersionName);
        }

        public void PresetContext(ref ExternalCommandData commandData, ref string message, ref ElementSet elements, ref REXContext Context)
        {
            // The base preset runs first, so the engine-level control fields are set before the
            // product fields are added.
            base.PresetContext(ref Context);
            Context.Product.Type = REXInterfaceType.Revit;
            Context.Product.Objects.Add("ExternalCommandData", commandData);
            Context.Product.Objects.Add("Elements", elements);
            Context.Product.Data.Add("Message", message);
            Context.Product.VersionName = RexConstants.GetServiceName();
            Context.Product.Data.Add("ProductVersion", Assembly.GetExecutingAssembly().GetName().Version.Major + "." + Assembly.GetExecutingAssembly().GetName().Version.Minor);
            // The detected edition can be empty, so a fixed "Structure" default is stored beside
            // it under its own key.
            Context.Product.Data.Add("REX_ProductSubName", (string)GetRevitSubName(commandData.Application.Application));
            Context.Product.Data.Add("REX_ProductSubNameDefault", "Structure");
            // Needs an active UI document. An imperial display unit system maps to IngUnitsSystem,
            // and every other value maps to metric.
            if (commandData.Application.ActiveUIDocument.Document.DisplayUnitSystem == DisplayUnit.IMPERIAL)
            {
                Context.Control.UnitsSystem = REXUnitsSystemType.IngUnitsSystem;
            }
            else
            {
                Context.Control.UnitsSystem = REXUnitsSystemType.MetricUnitsSystem;
            }
        }
    }

    /// <summary>
    /// Access object with no behavior of its own: Create, Destroy and Event always report success,
    /// and Initialize and Update do nothing. It only keeps the application passed in.
    /// </summary>
    public class REXESOPAccess : IREXExtensionAccess, IREXExtensionAccess2
    {
        REXApplication application;
        public REXESOPAccess(REXApplication App)
        {
            application = App;
        }

        public void Initialize()
        {
        }

        public bool Create()
        {
            return true;
        }

        public void Update()
        {
        }

        public bool Destroy()
        {
            return true;
        }

        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            return true;
        }
    }

    /// <summary>
    /// Base class for extensions. Derived classes override the virtual On... hooks and the Get...
    /// factories. The flags canClose and closed, together with the shared error list, coordinate
    /// Create, Run, Command and Close.
    /// </summary>
    public class REXExtension : IREXExtension, IREXExtension2, IREXExtension3
    {
        /// <summary>
        /// Created with the instance, so ExtensionContext never returns null.
        /// </summary>
        REXExtensionContext extensionContext = new REXExtensionContext();
        REXDFM dfm;
        REXLayout layout;
        REXUI ui;
        REXSystem system;
        REXApplication application;
        REXData data;
        REXResults results;
        bool canClose;
        bool closed;
        REXAccess mainAccess;
        REXExtensionSettings settings;
        REXEnvironment environment;
        bool isSetup;

        /// <summary>
        /// Created on first access, bound to this extension, and reused afterwards.
        /// </summary>
        public REXDFM DFM
        {
            get
            {
                if (dfm == null)
                {
                    dfm = new REXDFM(this);
                }
                return dfm;
            }
        }

        /// <summary>
        /// The main access is created here, so Initialize and OnInitialize can use it before Create
        /// builds anything else. canClose starts true, so the first close is allowed.
        /// </summary>
        public REXExtension(REXApplication App)
        {
            application = App;
            mainAccess = new REXAccess(App);
            canClose = true;
            isSetup = false;
        }

        /// <summary>
        /// Passes the application's current context to the OnSetContext hook.
        /// </summary>
        public void SetContext()
        {
            OnSetContext(ThisContext);
        }

        public void Initialize()
        {
            MainAccess.Initialize();
        }

        /// <summary>
        /// The order matters. The system, UI and layout exist before OnInitialize runs, so
        /// overrides can use them. GetData and GetResults must be overridden to return objects,
        /// because SetDefaults is called on their results directly.
        /// </summary>
        public virtual bool Create()
        {
            // Reset so that an extension created again runs OnClose once more on its next close.
            closed = false;

            system = new REXSystem(this);
            ui = new REXUI();
            layout = new REXLayout(ui);

            // A false result stops creation before the form, data or error handler are set up.
            if (OnInitialize() == false)
                return false;

            ui.MainForm = GetForm();
            ui.MainControl = GetControl();

            data = GetData();
            results = GetResults();
            data.SetDefaults();
            results.SetDefaults();

            // The handler is subscribed and the list cleared before OnCreate, so only errors
            // raised from here on count. The Create error context labels them as creation errors.
            system.SystemBase.Errors.ErrorsEventHandler += System_REXEvent;
            system.SystemBase.Errors.Clear();
            system.SystemBase.Errors.Context = REXErrorContext.Create;
            OnCreate();

            // OnCreateDialogs runs only if OnCreate added no errors, and creation succeeds only if
            // both steps left the list empty.
            if (this.System.SystemBase.Errors.Is == false)
            {
                OnCreateDialogs();
                if (this.System.SystemBase.Errors.Is == false)
                    return true;
            }
            // Any error from either step fails creation. The errors dialog is shown only when
            // ShowErrorsDialog is set, and SetCreateFail with an empty message clears it.
            if (this.System.SystemBase.Errors.Is == true)
            {
                if (ExtensionContext.Control.ShowErrorsDialog == true)
                {
                    this.System.SystemBase.Errors.Show(true, GetWindowForParent());
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// In Single mode this sets option bit 32, connects both progress reporters to the status
        /// bar's progress, header and label, and hides the close item and a print separator. In any
        /// other mode it hides the calculation buttons and their separator instead.
        /// </summary>
        public virtual void SetupCommands()
        {
            if (ThisContext.Control.Mode == REXMode.Single)
            {
                // The OR keeps bits already set, so options 5 become 37.
                Layout.ConstOptions = Layout.ConstOptions | 32L;

                this.System.SystemBase.Tools.Progress.ConnectExternal(UI.GetStatusProgress(), UI.GetStatusHeaderLabel(), UI.GetStatusLabel());
                this.System.SystemBase.Tools.ProgressTask.ConnectExternal(UI.GetStatusProgress(), UI.GetStatusHeaderLabel(), UI.GetStatusLabel());

                UI.HideCommand("ToolStripMenuItemClose");
                UI.HideCommand("ToolStripSeparatorAPrint");
            }
            else
            {
                UI.HideCommand("ToolStripButtonCalc");
                UI.HideCommand("ToolStripButtonCalcDropDown");
                UI.HideCommand("ToolStripSeparatorAC");
            }
        }

        /// <summary>
        /// Runs only with regional settings support turned on. The same description and image are
        /// used for a toolbar button, a menu bar item and a menu item, each grouped next to the
        /// named Save or SaveAs item.
        /// </summary>
        public virtual void AddCommands()
        {
            if (ExtensionContext.Control.RegionalSettingsSupport == true)
            {
                string sDesc;
                string sTitle;

                System.Drawing.Image RSCommandImage;

                sDesc = (string)this.System.RegionalSettings.RegionalSettingsBase.GetData("CommandDescription");
                sTitle = (string)this.System.RegionalSettings.RegionalSettingsBase.GetData("CommandDescription");
                RSCommandImage = (Image)this.System.RegionalSettings.RegionalSettingsBase.GetData("CommandImage");

                ToolStripItem RegSettingsButton;
                ToolStripItem RegSettingsMenu;
                ToolStripItem RegSettingsMenuF;
                RegSettingsButton = ToolStripHelper.AddToolItemGrouped(UI.GetToolBar(), "ToolStripButtonSave", "ToolStripButtonRS", sDesc, RSCommandImage, true, true, ToolStripItemDisplayStyle.Image, UI.CommandItems);
                // All three items open the same regional settings dialog.
                RegSettingsButton.Click += RegSettings_Click;
                RegSettingsMenu = ToolStripHelper.AddToolItemGrouped(UI.GetMenuBar(), "ToolStripMenuItemSaveAs", "ToolStripMenuItemRS", sDesc, RSCommandImage, true, true, ToolStripItemDisplayStyle.ImageAndText, UI.CommandItems);
                RegSettingsMenu.Click += RegSettings_Click;
                RegSettingsMenuF = ToolStripHelper.AddToolItemGrouped(UI.GetMenu(), "MenuItemSaveAs", "MenuItemRS", sDesc, RSCommandImage, true, true, ToolStripItemDisplayStyle.ImageAndText, UI.CommandItems);
                RegSettingsMenuF.Click += RegSettings_Click;
            }
        }

        /// <summary>
        /// The handler is attached only while the modal dialog is open and removed afterwards, so
        /// repeated clicks never stack handlers.
        /// </summary>
        void RegSettings_Click(object sender, EventArgs e)
        {
            this.System.RegionalSettings.Form.Event += new REXRegionalSettingsFormEventHandler(RegFormEvent);
            this.System.RegionalSettings.Form.ShowDialog(GetWindowForParent());
            this.System.RegionalSettings.Form.Event -= RegFormEvent;
        }

        /// <summary>
        /// Only an OK result saves regional settings through the main access and then notifies the
        /// hook, so a cancelled dialog changes nothing.
        /// </summary>
        void RegFormEvent(object sender, REXRegionalSettingsFormEventArgs e)
        {
            if (e.DialogResult == DialogResult.OK)
            {
                MainAccess.Event(REXAccess.REXAccessEvent.SaveRegionalSettings);
                OnRegionalSettingsChanged();
            }
        }

        /// <summary>
        /// Run calls this on every run, so the isSetup guard turns later calls into no-ops. The
        /// early return for no user interface leaves isSetup false. The flag is set only after all
        /// steps complete, so a call that stops part-way does not mark setup as done.
        /// </summary>
        public virtual void Setup()
        {
            if (isSetup == true)
                return;

            if (ExtensionContext.Control.UserInterface == false)
                return;

            // The wait cursor is shown for the duration of setup and restored at the end.
            Cursor.Current = Cursors.WaitCursor;

            // In Swing mode the form is not restored from user settings.
            if (ThisContext.Control.ControlMode != REXControlMode.Swing)
            {
                UI.SetupFormFromUserSettings(GetControl());
            }

            // The main control (page toolbox, dialog container, menus) is shown in the form's
            // MainPanel; a control the program hosts itself (Control mode) stays out of any form.
            if (ThisContext.Control.ControlMode != REXControlMode.Control && UI.MainForm != null && UI.MainControl != null)
                UI.AddToMainPanel(UI.MainControl);

            OnCreateLayout();

            SetupCommands();

            // Applies the hides requested by SetupCommands, so it must come after that call.
            UI.ApplyHiddenCommands();
            Layout.Setup();
            
            // Journaling data is loaded here and saved again in Run after OnSetData.
            OnLoadJournalingData();

            OnSetDialogs();

            // A template is loaded only in the edit-template run context; Run saves it back in the
            // same context through OnSaveTemplate.
            if (ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationEditTemplate)
                OnLoadTemplate();

            // Commands are added last, after hidden commands were applied and the layout set up.
            AddCommands();
            isSetup = true;
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// The default returns null. Create calls SetDefaults on the result, so derived extensions
        /// must override this.
        /// </summary>
        public virtual REXResults GetResults()
        {
            return null;
        }

        public virtual REXData GetData()
        {
            return null;
        }

        /// <summary>
        /// Created on first call and cached.
        /// </summary>
        public virtual REXExtensionSettings GetSettings()
        {
            if (settings == null)
            {
                settings = new REXExtensionSettings(this);
            }
            return settings;
        }

        /// <summary>
        /// Created on first call with the service name and cached.
        /// </summary>
        public virtual REXEnvironment GetREXEnvironment()
        {
            if (environment == null)
            {
                environment = new REXEnvironment(RexConstants.GetServiceName());
            }
            return environment;
        }
        
        public virtual string GetCaption()
        {
            return this.System.GetCaption(null);
        }
        public virtual string GetCaption(string AdditionalText)
        {
            return this.System.GetCaption(AdditionalText);
        }

        /// <summary>
        /// Uses a fallback chain. The subscription icon is chosen when the settings context for the
        /// current product has the Subscription option. If no icon is found yet, the icon named by
        /// OnGetExtensionName(Icon) is tried. If that also fails, the generic engine icon is used
        /// for names outside the install path, and the subscription icon otherwise.
        /// </summary>
        public virtual Icon GetIcon()
        {
            bool bSubscription = false;
            REXExtensionSettingsContext SelectedSettingsContext;
            Icon IconResult = null;

            // The settings context is looked up by the product type's enum name, for example
            // "Revit".
            SelectedSettingsContext = GetSettings().FindContext(Context.Product.Type.ToString());
            if (SelectedSettingsContext != null)
            {
                bSubscription = SelectedSettingsContext.CheckOption(REXExtensionSettingsContext.OptionList.Subscription);
            }
            if (bSubscription == true)
            {
                IconResult = Context.Engine.System.Resources.EngineIcon("SubscriptionIcon");
            }
            if (IconResult == null)
            {
                IconResult = Context.Engine.System.Resources.EngineIcon(OnGetExtensionName(REXExtensionNameContext.Icon));
            }
            if (IconResult == null)
            {
                if (RexModuleHelper.IsOutsideInstallPath(OnGetExtensionName(REXExtensionNameContext.Icon)))
                {
                    IconResult = Context.Engine.System.Resources.EngineIcon();
                }
                else
                {
                    IconResult = Context.Engine.System.Resources.EngineIcon("SubscriptionIcon");
                }
            }
            return IconResult;
        }

        /// <summary>
        /// Defaults to null. Close, Status and GetWindowForParent use the returned form, so
        /// extensions that reach those paths must return one.
        /// </summary>
        public virtual REXExtensionForm GetForm()
        {
            return null;
        }

        public virtual REXExtensionControl GetControl()
        {
            return null;
        }

        public virtual object GetAPI()
        {
            return null;
        }

        /// <summary>
        /// A Preferences event first updates the main access through OnPreferencesChanged. Every
        /// event, including that one, is then passed to OnEvent, whose value is returned.
        /// </summary>
        public virtual object Event(ref REXEvent EventStruct)
        {
            if (EventStruct.Event == REXEventType.Preferences)
            {
                OnPreferencesChanged();
            }
            return OnEvent(ref EventStruct);
        }

        /// <summary>
        /// Reports a status only in Multi mode. Modal and modeless runs are judged by the form:
        /// visible means Running, a set DialogResult means Ended, and anything else is Idle. Other
        /// control modes use the control's visibility. Every other case returns Unknown.
        /// </summary>
        public virtual object Status()
        {
            if (Context.Control.Mode == REXMode.Multi)
            {
                if ((Context.Control.ControlMode == REXControlMode.Modal) || (Context.Control.ControlMode == REXControlMode.Modeless))
                {
                    if (GetForm() != null)
                    {
                        if (GetForm().Visible == true)
                            return REXStatusType.Running;

                        if (GetForm().DialogResult != DialogResult.None)
                            return REXStatusType.Ended;

                        return REXStatusType.Idle;
                    }
                }
                else
                {
                    if (GetControl() != null)
                    {
                        if (GetControl().Visible == true)
                            return REXStatusType.Running;

                        return REXStatusType.Idle;
                    }
                }
            }
            return REXStatusType.Unknown;
        }

        /// <summary>
        /// About, Help, Run and RunClose fall through to OnCommand after doing their work, while
        /// Status, Close and RunContext return directly. A GetInformation request is checked
        /// separately and also ends in OnCommand unless it asks for the API.
        /// </summary>
        public virtual object Command(ref REXCommand CommandStruct)
        {
            if (CommandStruct.Command == REXCommandType.About)
            {
                this.System.About();
            }
            else if (CommandStruct.Command == REXCommandType.Help)
            {
                this.System.Help();
            }
            else if (CommandStruct.Command == REXCommandType.Status)
            {
                return Status();
            }
            else if (CommandStruct.Command == REXCommandType.Close)
            {
                // When closing is allowed, OnClose runs only once because of the closed flag. A
                // null or false CommandObject closes the application and returns true. A true
                // CommandObject outside modeless mode closes it and returns false. In modeless
                // mode it returns true without closing. A non-null CommandObject must be a bool
                // for the casts.
                if (OnCanClose(REXCanCloseType.Close) == true)
                {
                    if (closed != true)
                    {
                        OnClose();
                        closed = true;
                    }
                    if ((CommandStruct.CommandObject == null) || ((bool)CommandStruct.CommandObject == false))
                        ThisApplication.Close();
                    if ((CommandStruct.CommandObject != null) && ((bool)CommandStruct.CommandObject == true) && (Context.Control.ControlMode != REXControlMode.Modeless))
                    {
                        ThisApplication.Close();
                        return false;
                    }
                    return true;
                }
                // Resetting the result to None keeps a modal form open after a refused close.
                GetForm().DialogResult = DialogResult.None;
                return false;
            }
            else if (CommandStruct.Command == REXCommandType.Run)
            {
                Run();
            }
            else if (CommandStruct.Command == REXCommandType.RunClose)
            {
                Run();
                // Close runs even when Run failed, and the base OnCanClose(OK) always allows it.
                Close(DialogResult.OK, ExtensionContext.Control.ForceHideManager);
            }
            else if (CommandStruct.Command == REXCommandType.RunContext)
            {
                // A string CommandObject becomes the run context and is applied before running.
                // The command returns Run's result.
                if ((CommandStruct.CommandObject != null) && (CommandStruct.CommandObject.GetType() == typeof(string)))
                {
                    ExtensionContext.Control.RunContext = (string)CommandStruct.CommandObject;
                    ThisApplication.ApplyRunContext();
                }
                return Run();
            }

            // Here CommandObject must be non-null. "APIInterface" returns GetAPI's object. The
            // interactive-command query sets a flag that makes OnClose detach rather than destroy
            // the access, and then closes the form.
            if (CommandStruct.Command == REXCommandType.GetInformation)
            {
                if (CommandStruct.CommandObject.GetType().Equals(typeof(string)))
                {
                    if ((string)CommandStruct.CommandObject == "APIInterface")
                    {
                        return GetAPI();
                    }
                    else if ((string)CommandStruct.CommandObject == "REX_InteractiveCommandQuery")
                    {
                        ExtensionContext.Control.InteractiveCommand = true;
                        GetForm().Close();
                    }
                }
            }
            
            return OnCommand(ref CommandStruct);
        }

        /// <summary>
        /// Errors are cleared and labelled as setup errors first, so problems from Setup, OnSetData
        /// or journaling block the calculation. The work itself runs only if OnCanRun agrees and no
        /// errors exist. Results are shown even after errors. Any error leaves canClose false,
        /// which makes the next non-check close request fail once.
        /// </summary>
        public virtual bool Run()
        {
            this.System.SystemBase.Errors.Clear();
            system.SystemBase.Errors.Context = REXErrorContext.Setup;
            if (ExtensionContext.Control.UserInterface == true)
                Setup();

            OnSetData();
            OnSaveJournalingData();
            if ((OnCanRun() == true) && (this.System.SystemBase.Errors.Is == false))
            {
                // Errors raised from here on are labelled as calculation errors.
                system.SystemBase.Errors.Context = REXErrorContext.Calc;
                if (ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationClear)
                {
                    bool Implemented;
                    bool Cleared;
                    Implemented = false;
                    // The result maps as follows: not implemented gives Unknown, cleared gives
                    // Cleared, and implemented but not cleared gives NotCleared. The base OnClear
                    // reports not implemented.
                    Cleared = OnClear(out Implemented);
                    if (Implemented == false)
                    {
                        ThisContext.Extension.Result = REXResultType.Unknown;
                    }
                    else
                    {
                        if (Cleared == true)
                        {
                            ThisContext.Extension.Result = REXResultType.Cleared;
                        }
                        else
                        {
                            ThisContext.Extension.Result = REXResultType.NotCleared;
                        }
                    }
                }
                else if (ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationEditTemplate)
                {
                    // The value returned by OnSaveTemplate is ignored here.
                    OnSaveTemplate();
                }
                else
                {
                    OnRun();
                }
            }
            if ((this.System.SystemBase.Errors.Is == true) && (ExtensionContext.Control.ShowErrorsDialog == true))
            {
                // The Check type asks without resetting canClose, so showing the dialog does not
                // consume a pending refusal.
                this.System.SystemBase.Errors.Show(OnCanClose(REXCanCloseType.Check), GetWindowForParent());
            }

            OnShowResults();

            if (this.System.SystemBase.Errors.Is == true)
            {
                canClose = false;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Without errors it returns true and allows closing. With errors it asks Yes/No: Yes
        /// clears the errors and allows closing, while No blocks closing and returns false. It
        /// calls MessageBox directly, so the box appears even in NoUI mode.
        /// </summary>
        public virtual bool RunQuestion(string Caption, string Text)
        {
            DialogResult MsgRes;
            canClose = true;
            if (this.System.SystemBase.Errors.Is == true)
            {
                MsgRes = MessageBox.Show(GetWindowForParent(), Text, Caption, MessageBoxButtons.YesNo);
                if (MsgRes == DialogResult.Yes)
                {
                    this.System.SystemBase.Errors.Clear();
                    canClose = true;
                }
                else
                {
                    canClose = false;
                    return false;
                }
            }
            return true;
        }

        public virtual void Close()
        {
            // Closes with an OK result and hides the manager.
            Close(DialogResult.OK, true);
        }

        public virtual void Close(System.Windows.Forms.DialogResult Result, bool HideManager)
        {
            // Stored before OnClose runs, because OnClose reads ForceHideManager.
            ExtensionContext.Control.ForceHideManager = HideManager;
            // The base OnCanClose(OK) always returns true, so refusing here needs an override. A
            // refusal sets the form result to None to keep the form open.
            if (OnCanClose(REXCanCloseType.OK) == true)
            {
                if (closed != true)
                {
                    OnClose();
                    closed = true;
                }
                ThisApplication.Close();
                GetForm().DialogResult = Result;
            }
            else
            {
                GetForm().DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// Replaces all errors with a single fatal error REXE1. A null or empty message also turns
        /// the errors dialog off, so a failed Create then returns false without showing anything.
        /// </summary>
        public virtual void SetCreateFail(string Error)
        {
            this.System.SystemBase.Errors.Clear();
            this.System.SystemBase.Errors.AddError("REXE1", Error, null, REXErrorLevel.FatalError);
            if ((Error == null) || (Error == ""))
                ExtensionContext.Control.ShowErrorsDialog = false;
        }

        public virtual void SetCreateFail()
        {
            SetCreateFail("");
        }

        /// <summary>
        /// Sets the flag that OnCanClose consults for non-OK close requests.
        /// </summary>
        public virtual void SetCanClose(bool CanClose)
        {
            canClose = CanClose;
        }

        /// <summary>
        /// In Swing mode this returns the context's Parent if set, and otherwise the control owning
        /// the process main window, which Control.FromHandle returns as null when no WinForms
        /// control owns that handle. In other modes it returns the form when visible, and otherwise
        /// a window derived from the context.
        /// </summary>
        public virtual IWin32Window GetWindowForParent()
        {
            if (ThisContext.Control.ControlMode == REXControlMode.Swing)
            {
                if (ThisContext.Control.Parent != null)
                    return ThisContext.Control.Parent;
                return global::System.Windows.Forms.Control.FromHandle(Process.GetCurrentProcess().MainWindowHandle);
            }
            else
            {
                if (GetForm().Visible == true)
                    return GetForm();
                else
                    return PlatformHelper.GetWindowFromContext(ThisContext);
            }
        }

        public virtual IWin32Window GetTopWindowForParent()
        {
            // An active form of this application, such as an open sub-dialog, takes precedence
            // over the usual parent.
            if (global::System.Windows.Forms.Form.ActiveForm != null)
                return global::System.Windows.Forms.Form.ActiveForm;
            return GetWindowForParent();
        }

        public DialogResult ShowMessageBox(string text)
        {
            return ShowMessageBox(GetTopWindowForParent(), text);
        }

        public DialogResult ShowMessageBox(System.Windows.Forms.IWin32Window owner, string text)
        {
            return ShowMessageBox(owner, text, global::System.Windows.Forms.MessageBoxButtons.OK);
        }

        public DialogResult ShowMessageBox(string text, MessageBoxButtons buttons)
        {
            return ShowMessageBox(GetTopWindowForParent(), text, buttons);
        }

        public DialogResult ShowMessageBox(System.Windows.Forms.IWin32Window owner, string text, System.Windows.Forms.MessageBoxButtons buttons)
        {
            // With NoUI no box is shown. YesNo and YesNoCancel answer No, and every other button
            // set answers None, so callers see a negative answer.
            if (ExtensionContext.Control.NoUI == true)
            {
                if ((buttons == MessageBoxButtons.YesNo) || (buttons == MessageBoxButtons.YesNoCancel))
                    return DialogResult.No;
                return DialogResult.None;
            }
            else
            {
                // The caption comes from GetCaption, that is, from System with no extra text.
                return MessageBox.Show(owner, text, GetCaption(), buttons);
            }
        }

        public virtual void OnSetContext(REXContext context)
        {
        }

        /// <summary>
        /// An override that does not call this base skips mainAccess.Create, and returning false
        /// aborts Create.
        /// </summary>
        public virtual bool OnInitialize()
        {
            mainAccess.Create();
            return true;
        }

        public virtual void OnCreate()
        {
        }

        public virtual void OnCreateDialogs()
        {
        }

        public virtual void OnCreateLayout()
        {
        }

        /// <summary>
        /// Returning false skips the calculation, but Run still shows results and any errors.
        /// </summary>
        public virtual bool OnCanRun()
        {
            return true;
        }

        public virtual void OnRun()
        {
        }

        public virtual void OnUpdateDialogs()
        {
        }

        public virtual void OnSetDialogs()
        {
        }

        public virtual void OnSetData()
        {
        }

        public virtual void OnShowResults()
        {
        }

        public virtual void OnLoadJournalingData()
        {
            MainAccess.Event(REXAccess.REXAccessEvent.LoadJournalingData);
        }

        public virtual void OnSaveJournalingData()
        {
            MainAccess.Event(REXAccess.REXAccessEvent.SaveJournalingData);
        }

        /// <summary>
        /// The base returns the extension's name for every name context, including the icon lookup
        /// in GetIcon.
        /// </summary>
        public virtual string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return ThisContext.Extension.Name;
        }

        public virtual bool OnCanActivateLayout(REXLayoutItem LItem)
        {
            return true;
        }

        public virtual void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
        }

        public virtual void OnErrorSelected(REXErrorsEventArgs e)
        {
        }

        public virtual bool OnCanClose()
        {
            return OnCanClose(REXCanCloseType.Check);
        }

        /// <summary>
        /// OK requests are always allowed. When canClose is false the request is refused, and any
        /// type other than Check resets the flag, so a refusal happens once. For example, after a
        /// failed Run a Check returns false and keeps the flag, a Close then returns false and
        /// resets it, and the next Close is allowed.
        /// </summary>
        public virtual bool OnCanClose(REXCanCloseType Type)
        {
            if (Type == REXCanCloseType.OK)
                return true;
            if (canClose == false)
            {
                if (Type != REXCanCloseType.Check)
                    canClose = true;
                return false;
            }
            return canClose;
        }

        /// <summary>
        /// A modeless run that is not an interactive command destroys the main access, and every
        /// other case only detaches it. ForceHideManager adds the "ManagerCommand_Hide" entry to
        /// the error list and turns the errors dialog off.
        /// </summary>
        public virtual void OnClose()
        {
            if ((Context.Control.ControlMode == REXControlMode.Modeless) && (ExtensionContext.Control.InteractiveCommand == false))
            {
                mainAccess.Destroy();
            }
            else
            {
                mainAccess.Detach();
            }

            if (ExtensionContext.Control.ForceHideManager == true)
            {
                this.System.SystemBase.Errors.AddError("ManagerCommand_Hide", "ManagerCommand_Hide", null);
                ExtensionContext.Control.ShowErrorsDialog = false;
            }
        }

        /// <summary>
        /// Called from Event for a Preferences event, and passes the change to the main access.
        /// </summary>
        public virtual void OnPreferencesChanged()
        {
            MainAccess.Update();
        }

        public virtual void OnRegionalSettingsChanged()
        {
        }

        public virtual object OnCommand(ref REXCommand CommandStruct)
        {
            return null;
        }

        public virtual object OnEvent(ref REXEvent EventStruct)
        {
            return null;
        }

        public virtual string OnGetText(string Name)
        {
            return "";
        }

        public virtual void OnDataSaved(bool Result)
        {
        }

        public virtual bool OnDataSave()
        {
            return true;
        }

        public virtual void OnDataLoaded(bool Result)
        {
        }

        public virtual bool OnDataLoad()
        {
            return true;
        }

        /// <summary>
        /// The base reports that clearing is not implemented, so Run records an Unknown result.
        /// </summary>
        public virtual bool OnClear(out bool Implemented)
        {
            Implemented = false;
            return false;
        }

        /// <summary>
        /// The path comes from the "REX_TemplatePath" reference. A missing or empty path returns
        /// true without loading anything, and otherwise the result of LoadFromFile is returned.
        /// </summary>
        public virtual bool OnLoadTemplate()
        {
            string FileNameToLoad;
            FileNameToLoad = "";
            if (Context.Extension.References.ContainsKey("REX_TemplatePath") == true)
            {
                FileNameToLoad = (string)Context.Extension.References["REX_TemplatePath"];
            }
            if (FileNameToLoad != "")
            {
                return system.LoadFromFile(FileNameToLoad);
            }
            return true;
        }

        /// <summary>
        /// With a path, all data is saved there and that result returned. Without one, data goes to
        /// a temporary file whose path is stored under "REX_TemplatePath", replacing or adding the
        /// entry, so a later load or save uses that file. This branch always returns true.
        /// </summary>
        public virtual bool OnSaveTemplate()
        {
            string FileNameToSave;
            FileNameToSave = "";
            if (Context.Extension.References.ContainsKey("REX_TemplatePath") == true)
            {
                FileNameToSave = (string)Context.Extension.References["REX_TemplatePath"];
            }
            if (FileNameToSave != "")
            {
                return system.SaveToFile(FileNameToSave, REXSystem.DataOperationType.All);
            }
            else
            {
                FileNameToSave = system.SaveToTempFile();
                if (Context.Extension.References.ContainsKey("REX_TemplatePath") == true)
                {
                    Context.Extension.References["REX_TemplatePath"] = FileNameToSave;
                }
                else
                {
                    Context.Extension.References.Add("REX_TemplatePath", FileNameToSave);
                }
            }
            return true;
        }

        public REXApplication ThisApplication
        {
            get
            {
                return application;
            }
        }
        
        /// <summary>
        /// Returns null when no application is set. Context below reads the same value without that
        /// check.
        /// </summary>
        public Autodesk.REX.Common.REXContext ThisContext
        {
            get
            {
                if (ThisApplication != null)
                    return ThisApplication.Context2;
                return null;
            }
        }
        
        /// <summary>
        /// Returns Unknown when there is no context.
        /// </summary>
        public REXInterfaceType ThisProduct
        {
            get
            {
                if (ThisContext != null)
                    return ThisContext.Product.Type;
                return REXInterfaceType.Unknown;
            }
        }

        public REXExtensionContext.REXStandardRunContext ThisRunContext
        {
            get
            {
                return ExtensionContext.Control.StandardRunContext;
            }
        }

        public REXUI UI
        {
            get
            {
                return ui;
            }
        }

        public REXLayout Layout
        {
            get
            {
                return layout;
            }
        }

        /// <summary>
        /// Created on first access if needed, and Create later replaces it with a new instance.
        /// Preferences, Units and Progress read the field directly, so they need System or Create
        /// to have run first.
        /// </summary>
        public REXSystem System
        {
            get
            {
                if (system == null)
                {
                    system = new REXSystem(this);
                }
                return system;
            }
        }

        public REXPreferences Preferences
        {
            get
            {
                return system.Preferences;
            }
        }

        public REXUnits Units
        {
            get
            {
                return system.Units;
            }
        }

        public REXExtensionContext ExtensionContext
        {
            get
            {
                return extensionContext;
            }
        }

        public Autodesk.REX.Common.REXContext Context
        {
            get
            {
                return ThisApplication.Context2;
            }
        }

        public Autodesk.REX.Common.IREXProgress Progress
        {
            get
            {
                return system.SystemBase.Tools.Progress;
            }
        }

        public REXAccess MainAccess
        {
            get
            {
                return mainAccess;
            }
        }

        /// <summary>
        /// Forwards error-selection events from the error list subscribed in Create to
        /// OnErrorSelected.
        /// </summary>
        void System_REXEvent(object sender, REXErrorsEventArgs e)
        {
            OnErrorSelected(e);
        }

        /// <summary>
        /// Returns the same SOLRADEX access as the SOLRADEX property; the cast gives null when the entry is
        /// missing or of another type.
        /// </summary>
        public REXASDAccess RCAD
        {
            get
            {
                return mainAccess.Access("SOLRADEX") as REXASDAccess;
            }
        }

        /// <summary>
        /// Each accessor below looks up its key in the main access and casts the entry, returning
        /// null when the entry is missing or of another type.
        /// </summary>
        public REXASDAccess SOLRADEX
        {
            get
            {
                return mainAccess.Access("SOLRADEX") as REXASDAccess;
            }
        }

        public REXESOPAccess ESOP
        {
            get
            {
                return mainAccess.Access("ESOP") as REXESOPAccess;
            }
        }

        public REXRobotAccess Robot
        {
            get
            {
                return mainAccess.Access("Robot") as REXRobotAccess;
            }
        }

        public REXRevitAccess Revit
        {
            get
            {
                return mainAccess.Access("Revit") as REXRevitAccess;
            }
        }
    }
}
