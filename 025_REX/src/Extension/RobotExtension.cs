/*
 * Hosts the extension inside the REX framework. Each lifecycle hook runs the base behavior and,
 * when the host is Inventor, also forwards to a ProductExtension job held in mJob, combining the
 * job's answer with the base one. One static inv2robot instance is shared by every RobotExtension.
 * Create sets the form's options from what that interface detects, and Command copies the form's
 * choices into it, runs execute and then clears its references. Form, control, API and settings
 * objects are built on first request, while project data and results are built in the constructor.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Runtime.Serialization.Formatters.Binary;
using System.Diagnostics;
using REX.Common;
using ADWS = Autodesk.REX.Common;
using REX.DInventor2Robot;

namespace Extension
{
	#region RobotExtension

	class RobotExtension : REX.Common.REXExtension
	{
		#region Variables

		/// <summary>
		/// Static, so every instance and every call share one interface object; its references are
		/// cleared at the start of Create, after each transfer and on Cancel.
		/// </summary>
		public static inv2robot RobotInterface = new inv2robot();
		DataPersistence.RobotData mData;
		Results.ExtensionResults mResults;
		REX.DInventor2Robot.Resources.Dialogs.MainForm mForm;
		REX.DInventor2Robot.Resources.Dialogs.MainControl mControl;
		ExtensionSettings.RobotExtensionSettings mSettings;
		ExtensionAPI mAPI;
		/// <summary>
		/// Stays null unless OnInitialize finds an Inventor host; every forwarding hook checks it
		/// first.
		/// </summary>
		IREXExtension mJob;

		#endregion

		#region Constructor

		public RobotExtension(REX.Common.REXApplication App)
			: base(App)
		{
			// Data and results are only assigned here, so GetData, GetResults and their typed
			// getters return these same objects for the extension's whole life.
			this.mData = new DataPersistence.RobotData(this);
			this.mResults = new Results.ExtensionResults(this);
		}

		#endregion

		#region Public Methods

		public override void OnSetContext(ADWS.REXContext context)
		{
			// A matching process name forces the product type before base sees the context. For
			// example, a process named structuraldetailing matches StructuralDetailing.
			if (IsTargetProcess() == true)
			{
				this.ThisContext.Product.Type = ADWS.REXInterfaceType.StructuralDetailing;

			}
			base.OnSetContext(context);
		} 

		public override bool OnInitialize()
		{
			// Only an Inventor host gets a job. A false from the job's OnInitialize ends
			// initialization before base.OnInitialize runs.
			if (this.ThisApplication.Context2.Product.Type == ADWS.REXInterfaceType.Inventor)
			{
				this.mJob = new ProductExtensions.ProductExtension (this);
			}
			if (this.mJob != null)
            {
                if (!this.mJob.OnInitialize())
				{
					return false;
				}
			}
			return base.OnInitialize();
		}

		public override void OnCreate()
		{
			base.OnCreate();
			// Runs after base.OnCreate, so the shared interface receives this extension's Context.
			RobotInterface.setRexContext(this.Context);
			if (this.mJob != null)
			{
				this.mJob.OnCreate();
			}
		}

		public override void OnCreateDialogs()
		{
			base.OnCreateDialogs();

		}

		public override void OnCreateLayout()
		{
			base.OnCreateLayout();
			this.System.SetCaption();
			this.Layout.ConstOptions = 14336;
			this.Layout.ConstOptions |= 2;

			this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Results, "Layout", "", "Layout", 0L,
				 null,
				 null,
				  REX.DInventor2Robot.Properties.Resources.GetLogo()));

			if (this.mJob != null)
			{
				this.mJob.OnCreateLayout();
			}
		}

		public override void OnSetDialogs()
		{
			base.OnSetDialogs();
			this.Layout.SelectLayout("L1");
			if (this.mJob != null)
			{
				this.mJob.OnSetDialogs();
			}
		}

		public override void OnSetData()
		{
			base.OnSetData();
			if (this.mJob != null)
			{
				this.mJob.OnSetData();
			}
		}

		public override bool OnDataLoad()
		{
			return true;
		}

		public override void OnDataLoaded(bool Complete)
		{
		}

		public override bool OnDataSave()
		{
			return true;
		}

		public override void OnDataSaved(bool Complete)
		{
		}

		public override bool OnClear(out bool NotifyUser)
		{
		    NotifyUser = false;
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
			// Starts true; the job can only veto running and can never enable it.
			bool ret = true;
			if (this.mJob != null)
			{
				ret &= this.mJob.OnCanRun();
			}
			return ret;
		}

		public override void OnRun()
		{
			base.OnRun();
			if (this.mJob != null)
			{
				this.mJob.OnRun();
			}
		}

		public override void OnShowResults()
		{
			base.OnShowResults();
			if (this.mJob != null)
			{
				this.mJob.OnShowResults();
			}
		}

		public override bool OnCanClose(REXCanCloseType Type)
		{
			bool Ret = true;
			if (this.mJob != null)
			{
				// The & operator evaluates both sides, so base.OnCanClose still runs when the job
				// refuses. Closing needs both to agree.
				Ret &= this.mJob.OnCanClose(Type);
			}
			Ret &= base.OnCanClose(Type);
			return Ret;
		}

		public override void OnClose()
		{
			base.OnClose();
			if (this.mJob != null)
			{
				this.mJob.OnClose();
			}
		}

		public override void OnActivateLayout(REXLayoutItem Item, bool Activate)
		{
			base.OnActivateLayout(Item, Activate);
			if (this.mJob != null)
			{
				this.mJob.OnActivateLayout(Item, Activate);
			}
		}

		public override void OnErrorSelected(Autodesk.REX.Common.REXErrorsEventArgs Error)
		{
			base.OnErrorSelected(Error);
			if (this.mJob != null)
			{
				this.mJob.OnErrorSelected(Error);
			}
		}

		public override void OnPreferencesChanged()
		{
			// Base and job preference changes are bracketed by the DFM Before/After calls, which
			// must stay paired around them.
			this.DFM.BeforeParamsChange();

			base.OnPreferencesChanged();
			if (this.mJob != null)
			{
				this.mJob.OnPreferencesChanged();
			}
			this.DFM.AfterParamsChange();
		}

		public override string OnGetText(string Name)
		{
			switch (Name)
			{
				case "REX_ModuleDescription":
					// Description wording depends on the host type: Inventor gets
					// ModuleDescription, and any other host gets ModuleDescriptionInvariant.
					if (this.ThisApplication.Context2.Product.Type == ADWS.REXInterfaceType.Inventor)
					{
			   
					return REX.DInventor2Robot.Resources.Strings.Texts.ModuleDescription();
					}
					else
					{
						return REX.DInventor2Robot.Resources.Strings.Texts.ModuleDescriptionInvariant();
					}
				case "REX_VersionInfo":
					return REX.DInventor2Robot.Resources.Strings.Texts.VersionInfo();
				default:
					// Job text wins only when it is non-empty. ProductExtension returns an empty
					// string, so lookups fall to the resource table, whose GetString yields null
					// for unknown names.
					if (this.mJob != null)
					{
						string s = this.mJob.OnGetText(Name);
						if (!string.IsNullOrEmpty(s))
						{
							return s;
						}
					}
					return REX.DInventor2Robot.Resources.Strings.Texts.ResourceManager.GetString(Name);
			}
		}

		public override object OnCommand(ref ADWS.REXCommand Command)
		{
			object Ret = null;
			if (this.mJob != null)
			{
				Ret = this.mJob.OnCommand(ref Command);
			}
			// A null result means the job did not handle the command, so base handles it. Any
			// non-null job result is returned, and base is skipped.
			if (Ret == null)
			{
				return base.OnCommand(ref Command);
			}
			else
			{
				return Ret;
			}
		}

		public override object OnEvent(ref ADWS.REXEvent Event)
		{
			object Ret = null;
			if (this.mJob != null)
			{
				Ret = this.mJob.OnEvent(ref Event);
			}
			// Same rule as OnCommand: a null from the job hands the event to base.
			if (Ret == null)
			{
				return base.OnEvent(ref Event);
			}
			else
			{
				return Ret;
			}
		}

		public override object Command(ref ADWS.REXCommand Command)
		{
			switch (Command.Command)
			{
				// Select and Transfer both run the transfer. radioButton1 picks IMPORT_FROM_IFA;
				// otherwise the mode is SAVE_RTD on Inventor or LOAD_RTD elsewhere. radioButton3
				// picks CREATE_NEW; otherwise the mode is UPDATE.
				case ADWS.REXCommandType.Select:
				case ADWS.REXCommandType.Transfer:
					RobotInterface.setForm(ref this.mForm);
		            RobotInterface.setInterfaceType(ThisApplication.Context2.Product.Type);
		            RobotInterface.setHandle(ThisApplication.Context.Parent);
					if (this.ThisApplication.Context2.Product.Type == ADWS.REXInterfaceType.Inventor)
					{
						RobotInterface.setExtMode(this.mForm.radioButton1.Checked ? extMode.IMPORT_FROM_IFA : extMode.SAVE_RTD);					
					}
					else
					{
						RobotInterface.setExtMode(this.mForm.radioButton1.Checked ? extMode.IMPORT_FROM_IFA : extMode.LOAD_RTD);
					}
					RobotInterface.setImpMode(this.mForm.radioButton3.Checked ? impMode.CREATE_NEW : impMode.UPDATE);

					bool success = RobotInterface.execute();
					// References are cleared whether or not execute succeeded.
					RobotInterface.resetReferences();
					// Setting OK closes a modal form, while None keeps it open after a failed
					// transfer.
					if (success)
					{
						this.mForm.DialogResult = DialogResult.OK;
					}
					else
					{
						this.mForm.DialogResult = DialogResult.None;
					}
					break;
				case ADWS.REXCommandType.Cancel:
					RobotInterface.resetReferences();
					break;
			}
			// base.Command runs for every command type, after any transfer or reset above.
			return base.Command(ref Command);
		}

		public override object Event(ref ADWS.REXEvent Event)
		{
			return base.Event(ref Event);
		}

		/// <summary>
		/// Reads mForm directly, so the form must already exist; GetForm is what creates it. This
		/// method never chooses a mode itself: it only disables the radio buttons or forces one of
		/// them.
		/// </summary>
		public override bool Create()
		{
			var ret = base.Create();

			// Clears the shared interface before probing for the COM objects.
			RobotInterface.resetReferences();
			bool bAppFound = false;
			if (this.ThisApplication.Context2.Product.Type == ADWS.REXInterfaceType.Inventor)
            {
			bool bIFAvailable = false;
			// On the Inventor path, a missing COM object or a failed version check disables both
			// import choices and Apply, then shows the log.
			if (RobotInterface.robotCOMExist(ref bAppFound, true))
			{
				if (RobotInterface.RobotVerOK(ref bAppFound, true) && RobotInterface.RSAVersionOK)
				{
					// An empty project, or no running application reported through bAppFound,
					// leaves create-new as the only choice.
					if (RobotInterface.RobotProjEmpty(true) || !bAppFound)
					{
						this.mForm.radioButton3.Checked = true;
			            this.mForm.radioButton4.Enabled = false;					
					}
				}
				else
				{
					this.mForm.radioButton3.Enabled = false;
		            this.mForm.radioButton4.Enabled = false;
		            this.mForm.ButtonApply.Enabled = false;
		            RobotInterface.ShowLog();				
				}
			}
			else
			{
				this.mForm.radioButton3.Enabled = false;
		        this.mForm.radioButton4.Enabled = false;
		        this.mForm.ButtonApply.Enabled = false;
		        RobotInterface.ShowLog();
			}			
			// If the IFA COM object is missing or reports itself unavailable, the IFA option is
			// disabled and radioButton2 is forced.
			if (RobotInterface.IFACOMExist(true, out bIFAvailable))
			{
				if (!bIFAvailable)
				{
					this.mForm.radioButton1.Enabled = false;
		            this.mForm.radioButton2.Checked = true;				
				}
			}
			else
			{
				this.mForm.radioButton1.Enabled = false;
		        this.mForm.radioButton2.Checked = true;			
			}
			}
			else
			{
			// On the non-Inventor path, a missing COM object disables the IFA option and both
			// import choices, but Apply stays enabled.
			if (!RobotInterface.robotCOMExist(ref bAppFound, true))
			{
				this.mForm.radioButton1.Enabled = false;
		        this.mForm.radioButton2.Checked = true;
		        this.mForm.radioButton3.Enabled = false;
		        this.mForm.radioButton4.Enabled = false;
			}
			else
			{
				if (RobotInterface.RobotProjEmpty(true) || !bAppFound)
				{
					this.mForm.radioButton3.Checked = true;
		            this.mForm.radioButton4.Enabled = false;
				}
			}
			bool bIFAvailable;
			// Here a missing IFA COM object changes nothing. Only an object that is present but
			// unavailable forces radioButton2.
			if (RobotInterface.IFACOMExist(true, out bIFAvailable))
			{
				if (!bIFAvailable)
				{
					this.mForm.radioButton1.Enabled = false;
		            this.mForm.radioButton2.Checked = true;
				}
			}
			}			
			return ret;
		}

		public override void Setup()
		{
			base.Setup();
		}

        /// <summary>
        /// Built once on the first call and reused afterwards; GetControl goes through here.
        /// </summary>
        public REX.DInventor2Robot.Resources.Dialogs.MainControl CreateControl() {
                if ( ReferenceEquals(this.mControl , null))
                    this.mControl = new REX.DInventor2Robot.Resources.Dialogs.MainControl(this);

                return this.mControl ;
        }

		#endregion

		protected bool IsTargetProcess()
		{
				// Compares the current process name with the enum's name, ignoring case.
				string producttype = ADWS.REXInterfaceType.StructuralDetailing.ToString();
				string processname = Process.GetCurrentProcess().ProcessName;

				if (processname.ToLower() == producttype.ToLower())
				{
							return (true);
				}
		        return false;			
		}			

		#region REXExtension Get Methods
        public override REXExtensionForm GetForm() {
            // Created on first request and then reused; Create and Command rely on this instance.
            if ( ReferenceEquals(this.mForm , null))
                this.mForm = new REX.DInventor2Robot.Resources.Dialogs.MainForm(this);

            return this.mForm ;
        }

        public override REXExtensionControl GetControl() {
            return this.CreateControl();
        }

		public DataPersistence.RobotData GetProjectData()
		{
			return mData;
		}

		public Results.ExtensionResults GetResultsStore()
		{
			return mResults;
		}

		public override object GetAPI()
		{
			// Built once per extension and then reused.
			if (this.mAPI == null)
				this.mAPI = new ExtensionAPI(this);

			return this.mAPI;
		}

		/// <summary>
		/// Returns the same object as GetResultsStore, typed as the base results class.
		/// </summary>
		public override REX.Common.REXResults GetResults()
		{
			return mResults;
		}

		public override REXData GetData()
		{
			return mData;
		}

		public override REXExtensionSettings GetSettings()
		{
			// Built once per extension and then reused.
			if (this.mSettings == null)
				this.mSettings = new ExtensionSettings.RobotExtensionSettings(this);

			return this.mSettings;
		}
		#endregion
	}

	#endregion
}
