/*
 * Base for an extension module's host-facing object. The host calls Modal, or Create and then
 * Show, with a context, and each step hands work to the REXExtension that ThisExtension returns.
 * Create stores the context, settles the name, language, settings, run context, validity and the
 * extension's own Create, and then wires up the form or control. Show runs a modal dialog, a
 * modeless form or a headless Run, and records the outcome in the context. Context and Context2
 * convert between the two context shapes on demand, and most entry points log exceptions and
 * return a neutral value.
 */
namespace REX.Common
{
	using System;
	using System.Windows.Forms;
	using System.Collections.Generic;
	using Autodesk.REX.Common;
	using Localization;
	using App.Resolving;
	using App.Config;
	using RexExtensionHelpers;
	using Logging;

	public abstract class REXApplication : IREXApplication, IREXApplication2, IREXThisExtension
	{
		/// <summary>
		/// The two shapes of one context: whichever one was stored is used to build the other
		/// lazily.
		/// </summary>
		private REXContext RexContext;
		private REXApplicationContext RexApplicationContext;

		public abstract String GetVersion(REXVersionType Version);
		public abstract String GetText(String Name);

		public REXApplication()
		{
			try
			{
				RexApplicationContext = null;
				RexContext = null;
				// Subscribed once for each instance; Show and Close remove it again.
				System.Windows.Forms.Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(OnThreadException);

				AssemblyResolver.RegisterResolver();
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "REXApplication construct critical error! ", Exc);
			}
		}

		/// <summary>
		/// Hides any progress display as well as logging, so a crash does not leave a progress bar
		/// on screen.
		/// </summary>
		private void OnThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
		{
			Logger.SetSource("Engine");
			Logger.WriteException(Logger.LogSeverity.Error, "Unhandled exception!", e.Exception);
			AbortProgressBar();
		}

		/// <summary>
		/// Maps the RunContext string to an enum, for example "Robot" to Robot and "Custom" to
		/// Other. An empty or null string leaves StandardRunContext as it was.
		/// </summary>
		internal void ApplyRunContext()
		{
			String rCont = ThisExtension.ExtensionContext.Control.RunContext;
			if (rCont == "Revit")						ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.Revit;
				else if (rCont == "Robot")				ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.Robot;
				else if (rCont == "ESOP")				ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.ESOP;
				else if (rCont == "CBSPro")			ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.CBS;
				else if (rCont == "RCad")				ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.RCad;
				else if (rCont == "OperationClear")	ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.OperationClear;
				else if (rCont == "OperationEditTemplate")	ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.OperationEditTemplate;
				else if (rCont != "" && rCont != null)										ThisExtension.ExtensionContext.Control.StandardRunContext = REXExtensionContext.REXStandardRunContext.Other;
			
			// API context means the run context names the host product itself; for example, a
			// product of type Robot with RunContext "Robot" gives true.
			if (ThisExtension.ExtensionContext.Control.RunContext == ThisExtension.Context.Product.Type.ToString())	ThisExtension.ExtensionContext.Control.APIContext = true;
				else ThisExtension.ExtensionContext.Control.APIContext = false;

			// Only when no explicit UI choice is flagged: the UI is off for OperationClear or for
			// an API context (with a known run context), and on otherwise.
			if (!ThisExtension.ExtensionContext.Control.Flags.UserInterface)
			{
				if (ThisExtension.ExtensionContext.Control.StandardRunContext != REXExtensionContext.REXStandardRunContext.None && (ThisExtension.ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.OperationClear || ThisExtension.ExtensionContext.Control.APIContext))	
					ThisExtension.ExtensionContext.Control.UserInterface = false;
				else
					ThisExtension.ExtensionContext.Control.UserInterface = true;
				ThisExtension.ExtensionContext.Control.Flags.UserInterface = false;
			}
		}

		/// <summary>
		/// Reads the start parameters from Extension.References. A missing key resets its value to
		/// "" or false, and the direct casts throw InvalidCastException when a value has another
		/// type.
		/// </summary>
		internal void LoadReferences()
		{
			String str = ThisExtension.OnGetText("REX_ModuleDescription");
			// Falls back to the extension's description name when no localized text exists; the
			// result is written back so the host can read it.
			if (str == "" || str == null) str = ThisExtension.OnGetExtensionName(REXExtensionNameContext.Description);
			if (ThisContext.Extension.References.ContainsKey("REX_ModuleDescription")) ThisContext.Extension.References["REX_ModuleDescription"] = str;
				else ThisContext.Extension.References.Add("REX_ModuleDescription", str);			

			if (ThisContext.Extension.References.ContainsKey("REX_RunContext")) ThisExtension.ExtensionContext.Control.RunContext = (String)ThisContext.Extension.References["REX_RunContext"];
				else ThisExtension.ExtensionContext.Control.RunContext = "";

			if (ThisContext.Extension.References.ContainsKey("REX_VerifySelection")) ThisExtension.ExtensionContext.Control.VerifySelection = (bool)ThisContext.Extension.References["REX_VerifySelection"];
				else ThisExtension.ExtensionContext.Control.VerifySelection = false;

			if (ThisContext.Extension.References.ContainsKey("REX_NoUI")) ThisExtension.ExtensionContext.Control.NoUI = (bool)ThisContext.Extension.References["REX_NoUI"];
			else ThisExtension.ExtensionContext.Control.NoUI = false;

			// Runs last, so the run context just read is the one that gets mapped.
			ApplyRunContext();
		}
		/// <summary>
		/// Stops and returns false when Create fails, so Show never runs on a half-built extension.
		/// </summary>
		virtual public Boolean Modal(ref REXContext AppContext)
		{
			try
			{
				if (!Create(ref AppContext)) return false;
				return Show();
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Modal method exception!: ", Exc);
				return false;
			}
		}

		/// <summary>
		/// Reapplies the culture manager for the stored culture name.
		/// </summary>
		public void RestoreCultureInfo()
		{
			CultureHelper.GetCultureManagerByName(ThisContext.Control.CultureInfoName);
		}

		/// <summary>
		/// "ResourcesGet" takes the product's REX_Language, when present, before loading the
		/// culture. "ResourcesStatus" logs an error unless the culture is pl-PL. Any other value
		/// does nothing.
		/// </summary>
		void LanguageControl(String Module)
		{
			if (Module == "ResourcesGet")
			{
				if (ThisContext.Product.Data.ContainsKey("REX_Language")) ThisContext.Control.CultureInfoName = ThisContext.Product.Data["REX_Language"];
				CultureHelper.GetCultureManagerByName(ThisContext.Control.CultureInfoName);
			}
			else if (Module == "ResourcesStatus")
			{
				if (ThisContext.Control.CultureInfoName != "pl-PL") Logger.Write(Logger.LogSeverity.Error, "Language resources have not loaded!");
			}
		}
		/// <summary>
		/// Hook for derived classes: returning false stops Create before any context is stored.
		/// </summary>
		virtual public bool OnCreate()
		{		
			return true;
		}
		/// <summary>
		/// With no expiry configured, the extension is always valid. The dates are compared without
		/// the time of day, so the extension is already rejected on the expiry day itself.
		/// </summary>
		virtual public bool CheckValidity()
		{
			DateTime? ValidDateTime = ExtensionsConfig.GetExpiryDate();
			if (!ValidDateTime.HasValue) return true;
			String Message;

			DateTime dtNow = DateTime.Now;
			if (dtNow.Date >= ValidDateTime.Value.Date)
			{
				Message = ThisExtension.System.SystemMessage(REXSystem.SystemMesageType.Validity);
				if (string.IsNullOrEmpty(Message))
					Message = "The Beta version of Extensions {1} has expired on {0}";
				// The message template receives {0} as the expiry date and {1} as the version
				// name.
				Message = String.Format(Message, ValidDateTime.Value.Date.ToShortDateString(), ExtensionsConfig.GetVersionName());
				System.Windows.Forms.MessageBox.Show(ThisExtension.GetWindowForParent(), Message, ThisExtension.GetCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return false;
			}

			return true;
		}
		/// <summary>
		/// Order matters: the context is stored first, because ThisContext reads it. Then come the
		/// engine check, the extension's Initialize, the version and culture, settings, references,
		/// validity, the extension's Create and the context support checks, and only then the form
		/// or control.
		/// </summary>
		virtual public bool Create(ref REXContext AppContext)
		{
			try
			{
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

				// A context already present in a mode other than Object means Create has already
				// run, so it returns at once.
				if (ThisContext != null && ThisContext.Control.ControlMode != REXControlMode.Object) return true;
				if (!OnCreate()) return false;
				CultureHelper.SetResourceAssembly(null);
				RexContext = AppContext;
				REXController.m_Context = AppContext;
				// Extension name falls back to the module's own name when empty (its Application's
				// namespace, the name its assembly had), so later logging and settings have a name.
				if (ThisContext.Extension.Name == null || ThisContext.Extension.Name == "")
				{
					Logger.Write(Logger.LogSeverity.Warning, "Name of Extension has not set!\n" + "Using assembly name: " + GetType().Namespace);
					ThisContext.Extension.Name = GetType().Namespace;
				}

				if (ThisContext.Engine.System == null) 
				{
					Logger.Write(Logger.LogSeverity.Error, "REX Engine has not loaded!");
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
					return false;
				}

				ThisExtension.Initialize();
				// A user interface choice made by the start in the run context is explicit.
				if (ThisContext.Control.Flags.UserInterface) ThisExtension.ExtensionContext.Control.UserInterface = ThisContext.Control.UserInterface;
				List<String> keysBase = new List<String>();
				// The result picks the culture source: the product language when compatible,
				// otherwise the host's language LCID.
				Boolean getRes = RexModuleHelper.CheckVersionCompatibility(this, AppContext, ref keysBase, false);
				if (getRes) LanguageControl("ResourcesGet"); else CultureHelper.GetCultureManagerByLcid(ThisContext.Control.Language);
				ThisExtension.GetSettings().LoadSettings();
				if (ThisExtension.GetSettings().Languages.Valid) ThisExtension.ExtensionContext.Control.LanguagesSupport = ThisExtension.GetSettings().Languages.Supported;
				// The settings decide UI support only when no explicit UI choice has been flagged.
				if (ThisExtension.GetSettings().UserInterface.Valid && !ThisExtension.ExtensionContext.Control.Flags.UserInterface) ThisExtension.ExtensionContext.Control.UserInterface = ThisExtension.GetSettings().UserInterface.Supported;
				REXExtensionSettingsContext context = ThisExtension.GetSettings().FindContext(ThisContext.Product.Type.ToString());
				// The settings entry for the product type can override the control mode, but only
				// when that entry actually read one.
				if (context != null && context.ReadStatus.ControlMode) ThisContext.Control.ControlMode = context.ControlMode;
				if (ThisExtension.ExtensionContext.Control.LanguagesSupport && !CultureHelper.GetCultureManager().Loaded())
				{
					if (getRes) LanguageControl("ResourcesStatus");
				}
				// When incompatible, the check is repeated with its last argument true, after
				// settings and culture are set, and Create then fails.
				if (!getRes)
				{
					RexModuleHelper.CheckVersionCompatibility(this, AppContext, ref keysBase, true);
					return false;
				}
			
				if (ThisExtension == null)
				{
					Logger.Write(Logger.LogSeverity.Error, "Method ThisExtension has not implemented!");
					return false;
				}
			
				// Needs the settings and Initialize above, since ApplyRunContext reads the
				// extension context they fill.
				LoadReferences();
				if (!CheckValidity()) return false;
				if(!ThisExtension.Create())
				{
					// An error already recorded by the engine is not logged a second time.
					if (ThisContext.Engine.System.Errors.Is)
					{
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
						return false;
					}
					else
					{
						Logger.Write(Logger.LogSeverity.Error, "Method ThisExtension.Create() failed!");
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
						return false;
					}
				}

				if (!RexModuleHelper.CheckContextSupported(this, AppContext, true)) return false;
				// Extensions of the RSA level type stop here when the system reports the Lower
				// level.
				if (ThisExtension.ExtensionContext.Control.LevelType == REXExtensionContext.REXLevelType.RSA && ThisExtension.System.Level == REXLevel.Lower)
				{ Logger.Write(Logger.LogSeverity.Information, "Method ThisExtension.Create() RSA level low!"); return false; }
				if (ThisExtension.GetForm() == null) 
				{
					Logger.Write(Logger.LogSeverity.Error, "Method GetForm() has not implemented!");
				}

				System.Drawing.Icon icon = ThisExtension.GetIcon();
				if (icon != null) ThisExtension.GetForm().Icon = icon;
				// Control mode sets up here, because Show returns false in that mode and never
				// reaches its own Setup.
				if (ThisContext.Control.ControlMode == REXControlMode.Control)
				{
					if (ThisExtension.GetControl() == null)
					{
						Logger.Write(Logger.LogSeverity.Error, "Method GetControl() has not implemented!");
					}
					ThisExtension.Setup();
				}
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
				return true;
			}
			catch (System.Exception Exc)
			{
				// Every failure path restores the normal cursor; this one also hides the progress
				// display.
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Create method exception!: ", Exc);
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
				AbortProgressBar();
				return false;
			}
		}
		/// <summary>
		/// Builds a REXContext from the application context and hands it to the main Create.
		/// </summary>
		public Boolean Create(ref REXApplicationContext AppContext)
		{
			REXContext appCont = new REXContext();
			REXContext.Set(ref appCont, ref AppContext);
			return Create(ref appCont);
		}
		/// <summary>
		/// Same conversion as Create, then runs the whole Modal sequence.
		/// </summary>
		public Boolean Modal(ref REXApplicationContext AppContext)
		{
			REXContext appCont = new REXContext();
			REXContext.Set(ref appCont, ref AppContext);
			return Modal(ref appCont);
		}
		/// <summary>
		/// Three paths: a modal dialog in Object mode, a modeless form in other modes, or Run with
		/// no UI. A headless run always counts as success.
		/// </summary>
		virtual public Boolean Show()
		{
			try
			{
				if (ThisExtension == null || ThisExtension.GetForm() == null || ThisContext.Control.ControlMode == REXControlMode.Control) return false;
				ThisExtension.Setup();
				bool result = false;
				if (ThisExtension.ExtensionContext.Control.UserInterface)
				{
					if (ThisContext.Control.ControlMode == REXControlMode.Object)
					{
						result = (ThisExtension.GetForm().ShowDialog(ThisExtension.GetWindowForParent()) == DialogResult.OK);
						// Errors count as a handled result, so the run's own error state decides
						// the outcome below.
						if (ThisExtension.System.SystemBase.Errors.Is) result = true;
							else if (ThisExtension.ExtensionContext.Control.InteractiveCommand)
						{
							// The flag is cleared before the command, so each request triggers one
							// call; a true answer re-enters Show and shows the dialog again.
							ThisExtension.ExtensionContext.Control.InteractiveCommand = false;
							REXCommand command = new REXCommand(REXCommandType.CallUserInterface, "REX_InteractiveCommandCall");
							if ((bool)ThisExtension.Command(ref command)) Show();
						}
					}
					else
					{
						ThisExtension.GetForm().Show(ThisExtension.GetWindowForParent());
						result = true;
					}
				}
				else
				{
					result = true;
					ThisExtension.Run();
				}
				// The start reads the outcome from the context; a result the run set itself stays.
				if (ThisContext.Extension.Result == REXResultType.Unknown)
					ThisContext.Extension.Result = ThisExtension.System.HasErrors() ? REXResultType.Error : (result ? REXResultType.Ok : REXResultType.Cancel);
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
				// After Show returns, OnThreadException no longer logs this thread's exceptions.
				System.Windows.Forms.Application.ThreadException -= new System.Threading.ThreadExceptionEventHandler(OnThreadException);
				return result;
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Show method exception!: ", Exc);
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
				System.Windows.Forms.Application.ThreadException -= new System.Threading.ThreadExceptionEventHandler(OnThreadException);
				AbortProgressBar();
				return false;
			}
		}
		/// <summary>
		/// Background mode only hides the form, so it stays alive for reuse; other modes close it
		/// and dispose the layout controls.
		/// </summary>
		virtual public void Close()
		{
			try
			{
				if (ThisExtension == null || ThisExtension.GetForm() == null || ThisContext.Control.ControlMode == REXControlMode.Control) return;
				if (ThisContext.Control.ControlMode == REXControlMode.Background) ThisExtension.GetForm().Hide();
				else 
				{
					ThisExtension.GetForm().Close();
					ThisExtension.Layout.DisposeControls();
				}
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Close method exception!: ", Exc);
			}
			// Outside the try, so the handler is removed even when closing throws.
			System.Windows.Forms.Application.ThreadException -= new System.Threading.ThreadExceptionEventHandler(OnThreadException);
		}
		/// <summary>
		/// Returns a control only in Control mode; other modes use the form instead.
		/// </summary>
		virtual public UserControl Control()
		{
			try
			{
				if (ThisExtension == null || ThisExtension.GetControl() == null || ThisContext.Control.ControlMode != REXControlMode.Control) return null;
				return ThisExtension.GetControl();
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Control method exception!: ", Exc);
				return null;
			}
		}
		virtual public object Event(ref REXEvent EventStruct)
		{
			try
			{
				if (ThisExtension == null) return null;
				return ThisExtension.Event(ref EventStruct);
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Event method exception!: ", Exc);
				return null;
			}
		}
		/// <summary>
		/// Passes commands to the extension, with one special case: the string command
		/// "UserInterface". A null answer turns the UI on unless a choice was flagged, and returns
		/// true. A Boolean answer sets the UI directly. Any other answer is returned unchanged.
		/// </summary>
		virtual public object Command(ref REXCommand CommandStruct)
		{
			try
			{
				if (ThisExtension == null) return null;
				object retObj = ThisExtension.Command(ref CommandStruct);
				if (CommandStruct.CommandObject != null && CommandStruct.CommandObject.GetType().Equals(typeof(String)) &&
					(String)CommandStruct.CommandObject == "UserInterface")
				{
					if (retObj == null)
					{
						if (!ThisExtension.ExtensionContext.Control.Flags.UserInterface)
						{
							ThisExtension.ExtensionContext.Control.UserInterface = true;
							ThisExtension.ExtensionContext.Control.Flags.UserInterface = false;
						}
						return true;
					}
					else if (retObj.GetType().Equals(typeof(Boolean)))
					{
						ThisExtension.ExtensionContext.Control.UserInterface = (bool)retObj;
					}
				}
				return retObj;
			}
			catch (System.Exception Exc)
			{
				Logger.SetSource("");
				Logger.WriteException(Logger.LogSeverity.Error, "Command method exception!: ", Exc);
				return null;
			}
		}
		/// <summary>
		/// Always false in Control mode or without a form, and setting it there has no effect.
		/// </summary>
		virtual public Boolean Visible
		{
			get
			{
				try
				{
					if (ThisExtension == null || ThisExtension.GetForm() == null || ThisContext.Control.ControlMode == REXControlMode.Control) return false;
					return ThisExtension.GetForm().Visible;
				}
				catch (System.Exception Exc)
				{
					Logger.SetSource("");
					Logger.WriteException(Logger.LogSeverity.Error, "Visible property get exception!: ", Exc);
					return false;
				}
			}
			set
			{
				try
				{
					if (ThisExtension == null || ThisExtension.GetForm() == null || ThisContext.Control.ControlMode == REXControlMode.Control) return;
					ThisExtension.GetForm().Visible = value;
				}
				catch (System.Exception Exc)
				{
					Logger.SetSource("");
					Logger.WriteException(Logger.LogSeverity.Error, "Visible property set exception!: ", Exc);
				}
			}
		}
		/// <summary>
		/// Derived classes return their extension; with the default null, ThisExtension is null and
		/// the entry points return early.
		/// </summary>
		virtual public REXExtension GetExtension()
		{
			return null;
		}
		/// <summary>
		/// Built once from RexContext and then cached; null until Create has stored a context.
		/// </summary>
		public REXApplicationContext Context
		{
			get
			{
				if (RexApplicationContext == null && ThisContext != null)
				{
					RexApplicationContext = new REXApplicationContext();					
					REXContext.Set(ref RexApplicationContext, ref RexContext);
				}
				return RexApplicationContext;
			}
		}
		/// <summary>
		/// The reverse of Context: built from the application context only when no REXContext is
		/// held.
		/// </summary>
		public REXContext Context2
		{
			get
			{
				if (RexContext == null && RexApplicationContext != null)
				{
					RexContext = new REXContext();					
					REXContext.Set(ref RexContext, ref RexApplicationContext);
				}
				return RexContext;
			}
		}
		/// <summary>
		/// Goes through Context, so it needs a stored context.
		/// </summary>
		public REXProduct ContextProduct 
		{ 
			get
			{
				return Context.Product;
			}
		}
		public REXContextProduct ContextProduct2
		{ 
			get
			{
				return Context2.Product;
			}
		}
		/// <summary>
		/// Exceptions are swallowed because this runs inside error handlers.
		/// </summary>
		private void AbortProgressBar()
		{
			try
			{
				if (ThisContext.Engine.System != null)
				{
					ThisContext.Engine.System.Tools.Progress.Hide();          
					ThisContext.Engine.System.Tools.ProgressTask.Hide();
				}
			}
			catch
			{
			}
		}

	//-----------  Applicatioin & Extension functions access  -----------//

		private REXExtension assignedExtension;

		/// <summary>
		/// The extension from GetExtension, unless one was assigned.
		/// </summary>
		public REXExtension ThisExtension 
		{ 
			get { return assignedExtension ?? this.GetExtension(); }
			set { assignedExtension = value; }
		}
		public REXApplication ThisApplication { get { return this; } }
		/// <summary>
		/// Null until Create stores the host's context.
		/// </summary>
		public REXContext ThisContext { get { return RexContext; } }
	}
}
