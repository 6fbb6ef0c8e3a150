using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using App.Dialogs;
using App.Views;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using ColumnReinforcementResults;
using Diagnostics;
using FormworkUI;
using LifecycleHooks;
using MountingPartsUI;
using RebarExport;
using RebarExtensions;
using RebarStirrupDesign;
using ReinforcedColumn;
using ReinforcementBars;
using REX.Common;
using REX.DReinfColumn;
using REX.DReinfColumn.Resources.Dialogs;
using REX.DReinfColumn.Resources.Strings;
using RexConfiguration;

namespace ColumnReinforcement.Calculation
{
	/// <summary>
	/// Calculation model
	/// DReinfColumn
	/// </summary>
	internal sealed class ColumnReinforcementExtension : REXExtension
	{
		#region Members

		/// <summary>
		/// True when the extension runs inside the SOLRADEX host
		/// </summary>
		private bool UsingInSolradex3Ext;

		/// <summary>
		/// True when the extension runs in the SOLRADEX formwork context
		/// </summary>
		private bool UsingInRobotStructural3Ext;

		/// <summary>
		/// True when the extension runs in an SOLRADEX 3D creation context
		/// </summary>
		private bool UsingInRevit3Ext;


		private ColumnReinforcementData extensionData;
		private ColumnReinforcementResults.ResultStore extensionResults;
		private IDialogHandler extensionEvaluation;

		private MainForm extensionForm;
		private MainControl extensionControl;
		private ColumnSectionGeometry.SectionGeometryControl controlGeom;
		private StirrupPanel controlStirrup;
		private BarsPanel controlBars;
		private FormworkControl controlFormwork;
		private RsaSectionGeometry.SectionGeometryControl controlRsaGeom;
		private UserControlArbitrary controlArbitrary;
		private UserControlReinfAreas controlReinfAreas;
		private MountingPartsControl controlMountingParts;

		private bool hasArbitrary;
		private bool hasReinfAreas;
		private bool hasSecondaryBars;
		private bool isSuppressed;

		private bool isAreasExtension;

		private REX.API.Reinforcement.Column.Geometry geometry;
		private REX.API.Reinforcement.Column.Bars bars;
		private REX.API.Reinforcement.Column.Stirrup stirrup;
		private REX.API.Reinforcement.Column.ReinforcementAreas areaSection;

		/// <summary>
		/// Holds the settings of the last calculation. Callers read and replace it through GetItems
		/// and SetItems.
		/// </summary>
		private List<object> lastCalcSettings = new List<object>();

		private RobotContextMode robotContextMode = RobotContextMode.eREINFORCEMENT_PARAM;

		private ExtensionAPI extensionApi;
		#endregion Members


		#region Construct/Destruct

		/// <summary>
		/// Create a new instance of the column reinforcement extension
		/// </summary>
		/// <param name="App">The Core App</param>
		public ColumnReinforcementExtension(REXApplication App)
			: base(App)
		{
			// Data and results exist from construction, so the host can query them before
			// OnCreate.
			extensionData = new ColumnReinforcementData(this);
			extensionResults = new ColumnReinforcementResults.ResultStore(this);
			isAreasExtension = false;

			// These are defaults only. OnCreate turns the arbitrary layout off for Robot and SOLRADEX,
			// and can turn on secondary bars.
			SetHasArbitraryLayout(true);
			SetHasReinfAreas(false);
			SetSuppressed(false);


			geometry = new REX.API.Reinforcement.Column.Geometry();
			bars = new REX.API.Reinforcement.Column.Bars();
			stirrup = new REX.API.Reinforcement.Column.Stirrup();
			areaSection = new REX.API.Reinforcement.Column.ReinforcementAreas();
		}

		#endregion Construct/Destruct


		#region Virtual Methods

		/// <summary>
		/// Called after this extension has been initialized<br />
		/// <para>
		/// Performs the initialization of this extension. Override this method to initialize the language support.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </summary>
		/// <returns>True, if the initialization succeeded, otherwise False. If initialization fails, all following calls to Create or CreateExtension will fail.</returns>
		public override bool OnInitialize()
		{
			// Regional unit settings are turned on only for Revit.
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_REVIT)
			{
				this.ExtensionContext.Control.RegionalSettingsSupport = true;
			}
			return base.OnInitialize();
		}

		/// <summary>
		/// Called when the extension is being created
		/// </summary>
		/// <remarks>
		/// <para>
		/// Creates the extension. Override this method to create specific additional objects needed by your implementation of the extension.
		/// This function will be called automatically when needed. Do not call directly from outside this class.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </remarks>
		public override void OnCreate()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_REVIT)
			{
				// In Revit, the user's element selection is restored when the extension ends.
				Revit.AutoSelectionRestore = true;
			}
			// The host handler is chosen only once. A later OnCreate keeps the existing handler
			// and does not re-read the product type or run context.
			if (this.extensionEvaluation == null)
			{
				if (this.extensionData == null)
				{
					this.extensionData = new ColumnReinforcementData(this);
				}

				base.OnCreate();

				if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_REVIT)
				{
					if (!this.ExtensionContext.Control.NoUI)
					{
						// Mounting parts (page L5) are offered only in Revit with a UI. This flag
						// must be set before OnCreateDialogs, because it decides whether
						// controlMountingParts is ever created.
						this.SetHasSecondaryBars(true);
					}

					// API contexts get handlers meant to run without the dialog. Interactive runs
					// get the UI-bound ones. The same split repeats for every host below.
					if (this.ExtensionContext.Control.APIContext)
						this.extensionEvaluation = new ColumnReinforcement.ElementHandling.ColumnReinforcementExtension(this);
					else
						this.extensionEvaluation = new ColumnRebarExtension(this);
				}
				else if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
				{
					if (this.ExtensionContext.Control.APIContext)
						this.extensionEvaluation = new ExtensionWidgets.ExtensionComboWidget(this);
					else
						this.extensionEvaluation = new BaseControls.ColumnReinforcementExtension(this);

					// Robot has no arbitrary-section page. This overrides the constructor default
					// before OnCreateDialogs, so controlArbitrary and page L4 are never built
					// here.
					this.SetHasArbitraryLayout(false);
				}
				else if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_MAXIFLOOR)
				{
					// UsingInSolradex3Ext is set only for this host. Every later host branch (geometry
					// control, SetDialog, OnCanRun, OnClose) tests it before falling back to the
					// Revit-style geometry control.
					this.UsingInSolradex3Ext = true;
					// The other two SOLRADEX flags come only from the exact run-context strings. Any
					// other run context leaves both false.
					this.UsingInRobotStructural3Ext = (this.ExtensionContext.Control.RunContext == "SOLRADEXFormwork");
					this.UsingInRevit3Ext = (this.ExtensionContext.Control.RunContext == "SOLRADEXCreate3d" || this.ExtensionContext.Control.RunContext == "SOLRADEXCreate3dShape");

					if (this.ExtensionContext.Control.APIContext)
						this.extensionEvaluation = new FormworkApi.ApiFormworkContextHandler(this);
					else
						this.extensionEvaluation = new ColumnReinforcement.Detailing.ReinforcementExtension(this);

					this.SetHasArbitraryLayout(false);
				}
				else
				{
					if (this.ExtensionContext.Control.APIContext)
						this.extensionEvaluation = new EmptyElementDataResolver(this);
					else
						this.extensionEvaluation = new LifecycleExtension(this);

				}

			}

			// Under the clear-operation run context a handler is still chosen, but its OnCreate is
			// skipped. Outside that context the handler's OnCreate runs on every call, even when
			// the handler already existed and the block above was skipped.
			if (this.ExtensionContext.Control.StandardRunContext != REXExtensionContext.REXStandardRunContext.OperationClear)
				this.extensionEvaluation.OnCreate();
		}

		/// <summary>
		/// Called after a command has been executed.
		/// </summary>
		/// <param name="cmd">The command being executed</param>
		/// <returns>Relevant data, that is returned to the caller</returns>
		public override object OnCommand(ref REXCommand cmd)
		{
			// Only string commands are handled. Any string, recognised or not, still reapplies the
			// run context. A string other than the two tags keeps the current mode.
			if (cmd.CommandObject != null && cmd.CommandObject.GetType() == typeof(string))
			{
				string strReinforced = (string)cmd.CommandObject;

				if (strReinforced == "RCT:GEOM")
				{
					this.robotContextMode = RobotContextMode.eGEOM_DEFINITION;
				}

				if (strReinforced == "RCT:REINF")
				{
					this.robotContextMode = RobotContextMode.eREINFORCEMENT_PARAM;
				}

				// Re-applies the run context so that pages depending on IsGeometryDefinition
				// reflect the new mode.
				this.ThisApplication.ApplyRunContext();
			}
			return null;
		}

		/// <summary>
		/// Called when creating the dialog
		/// </summary>
		/// <remarks>
		/// <para>
		/// Creates the dialogs. Override this method to create specific dialogs needed by your implementation of the extension.
		/// This function will be called automatically when needed. Do not call directly from outside this class.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </remarks>
		public override void OnCreateDialogs()
		{
			// Call the base method
			base.OnCreateDialogs();

			controlBars = new BarsPanel(this);

			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
			{
				controlRsaGeom = new RsaSectionGeometry.SectionGeometryControl(this);
			}
			else if (UsingInSolradex3Ext)
			{
				controlFormwork = new FormworkControl(this);
			}
			else
			{
				controlGeom = new ColumnSectionGeometry.SectionGeometryControl(this);
			}

			controlStirrup = new StirrupPanel(this);

			if (this.HasArbitraryLayout())
			{
				controlArbitrary = new UserControlArbitrary(this);
			}
			if (this.HasSecondaryBars())
			{
				controlMountingParts = new MountingPartsControl(this);
			}
		}
		/// <summary>
		/// Called when creating layout
		/// </summary>
		/// <remarks>
		/// <para>
		/// Creates the layouts. Override this method to create specific layout templates needed by your implementation of the extension.
		/// This function will be called automatically when needed. Do not call directly from outside this class.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </remarks>
		public override void OnCreateLayout()
		{
			// Call the base method
			base.OnCreateLayout();

			// The form layout is set before the pages refresh, because the refresh calls below
			// fill controls hosted by that form.
			this.extensionForm.SetLayout();
			this.controlBars.CommitChanges();

			if (this.IsGeometryDefinition())
			this.System.SetCaptionFull(Texts.GeometryDefinitionTitle());

			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
			{
				this.controlRsaGeom.BindExtension();
			}
			else if (UsingInSolradex3Ext)
			{
				this.controlFormwork.RefreshContent();
			}
			else
			{
				this.controlGeom.RefreshContent();
			}
			this.controlStirrup.RefreshContent();

			// Hide the sub menu
			// Defined in REXForm
			this.UI.HideCommand("ToolStripSeparatorBPrint");
			this.UI.HideCommand("ToolStripMenuItemPrint");
			this.UI.HideCommand("toolStripSeparator7");
			this.UI.HideCommand("MenuItemPrint");
			this.UI.HideCommand("MenuItemCalculations");

			// Set no blocking replacement for calculation
			this.Layout.ConstOptions = 2048 + 1;
			this.Layout.ConstOptions |= 49152 + 64;

			// Set the layout
			// Layout 1
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
			{
				this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", Texts.ListType1(), 2, controlRsaGeom, null, 0));
			}
			else if (UsingInSolradex3Ext)
			{
				this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", Texts.ListType1(), 2, controlFormwork, null, 0));
			}
			else
			{
				this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", Texts.ListType1(), 2, controlGeom, null, 0));
			}
			// Layout 2
			this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L2", "", Texts.ListType2(), 2, controlStirrup, null, 1));
			// Layout 3
			this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L3", "", Texts.ListType3(), 2, controlBars, null, 2));

			// Page L4 is added only if the arbitrary control was created in OnCreateDialogs. Both
			// depend on the same flag, so the flag must not change between the two calls.
			if (this.HasArbitraryLayout())
			{
				this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L4", "", Texts.ListType4(), 2, controlArbitrary, null, 3));
			}
			//Layout 5
			if (this.HasSecondaryBars())
			{
				this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L5", "", Texts.ListType5(), 2, controlMountingParts, null, 4));
			}

			// Geometry-only runs show just page L1. L5 is visited only when mounting parts exist,
			// and the null check covers L4 when the arbitrary page was never added.
			if (UsingInRobotStructural3Ext || IsGeometryDefinition())
			{
				for (int i = 2; i <= 5; i++)
				{
					if ((i != 5) || this.HasSecondaryBars())
					{
						REXLayoutItem item = this.Layout.GetItem("L" + i.ToString());
						if (item != null)
						{
							item.Visible = false;
						}
					}
				}
			}
			//
			// Set up shortcuts
			REXLayoutItem layoutSet = this.Layout.GetItem("L1");

			// GetItem("L1") cannot be null here, because L1 is added unconditionally in every host
			// branch above.
			layoutSet.DisableCommands.Add("ToolStripMenuItemPrint");
		}

		/// <summary>
		/// Called when setting up the dialog
		/// </summary>
		/// <remarks>
		/// <para>
		/// Sets up the dialogs. The dialogs are created in OnCreateDialogs so this method is used to complete the setup.
		/// This function will be called automatically when needed. Do not call directly from outside this class.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </remarks>
		public override void OnSetDialogs()
		{
			// Call the base method
			base.OnSetDialogs();

			if (extensionEvaluation != null)
			{
				extensionEvaluation.OnSetDialogs();
			}
			
			SetDialog();
		}

		/// <summary>
		/// Shows or hides the arbitrary section layout
		/// </summary>
		/// <param name="bShow">True whether the option should be shown, false otherwise</param>
		public void ToggleArbitraryLayout(bool bShow)
		{
			// L4 is added only when it is absent and bShow is true, and it is removed only when it
			// is present and bShow is false. Any other combination leaves the layout unchanged.
			if (this.Layout.GetItem("L4") == null)
			{
				if (bShow == true)
				{
					if (controlArbitrary == null)
					{
						// A control created late is loaded through SetDialog before it is shown,
						// because OnSetDialogs has already run by now.
						controlArbitrary = new UserControlArbitrary(this);
						controlArbitrary.SetDialog();
					}
					this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L4", "", Texts.ListType4(), 2, controlArbitrary, null, 3));
					// Layout.Setup must follow AddLayout so the new page is built into the running
					// layout.
					this.Layout.Setup();
				}
			}
			else
			{
				if (this.Layout.GetItem("L4") != null && bShow == false)
				{
					this.Layout.RemoveLayout("L4");
				}
			}
		}

		/// <summary>
		/// Shows or hides the reinforcement areas layout
		/// </summary>
		/// <param name="bShow">True whether the option should be shown, false otherwise</param>
		public void SetReinfAreasLayout(bool bShow)
		{
			if(bShow)
			{
				// Only section types 2 and 7 accept reinforcement areas. For any other type a
				// request to show falls through, and the removal below does not run because bShow
				// is true, so nothing changes.
				if (extensionData.Geometry.SectType == 2 || extensionData.Geometry.SectType == 7)
				{
					SetHasReinfAreas(true);

					// Page L6 is added whenever it is absent, and controlReinfAreas is created on first need.
					if (this.Layout.GetItem("L6") == null)
					{
						if (controlReinfAreas == null)
							controlReinfAreas = new UserControlReinfAreas(this);
						this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L6", "", Texts.ListType6(), 2, controlReinfAreas, null, 5));
						this.Layout.Setup();
					}
					return;
				}
			}

			if (this.Layout.GetItem("L6") != null && !bShow)
			{
				SetHasReinfAreas(false);
				this.Layout.RemoveLayout("L6");
			}
		}

		/// <summary>
		/// Set all the GUI objects loaded whenever a new file is loaded
		/// </summary>
		public override void OnSetData()
		{
			base.OnSetData();

			// Each control is null-checked because only one geometry control exists per host, and
			// the optional pages may never have been created.
			if (controlBars != null)
			{
				controlBars.SaveToSettings();
			}

			if (controlGeom != null)
			{
				controlGeom.SaveSettings();
			}

			if (controlStirrup != null)
			{
				controlStirrup.SaveSettings();
			}
			if (controlFormwork != null)
			{
				controlFormwork.SaveSettings();
			}
			if (controlRsaGeom != null)
			{
				controlRsaGeom.SaveSectionData();
			}
			if (this.HasArbitraryLayout() && controlArbitrary != null)
			{
				controlArbitrary.SetData();
			}
			if (controlMountingParts != null)
			{
				controlMountingParts.SaveMountingParts();
			}
			
			// Area data is written back only when both mounting parts and reinforcement areas are
			// enabled.
			if (this.HasSecondaryBars() && this.HasReinfAreas() && controlReinfAreas != null)
			{
				controlReinfAreas.SetData();
			}

			if (extensionForm != null)
			{
				extensionForm.SetData();
			}
		}

		/// <summary>
		/// Gets the text for the specified key.
		/// General overridable function. Specific REXs's should override this with their version if needed.
		/// </summary>
		/// <param name="key">The text key.</param>
		/// <returns>The text for the specified key</returns>
		public override string OnGetText(string key)
		{
			if (key == "REX_ModuleDescription")
				return Texts.RexModuleDescription();

			return Texts.ResourceManager.GetString(key);
		}

		/// <summary>
		/// Gets the name of the extension
		/// </summary>
		/// <param name="strContext">Additional context specification</param>
		/// <returns></returns>
		public override string OnGetExtensionName(REXExtensionNameContext strContext)
		{
			// While isAreasExtension is true the host sees a different extension name.
			// ActivateAreasMode sets it only around one call.
			if (isAreasExtension)
			{
				return "ReinforcementColumnAreas";
			}
			return base.OnGetExtensionName(strContext);
		}

		/// <summary>
		/// Called on various Canxxxx events
		/// </summary>
		/// <returns></returns>
		public override bool OnCanRun()
		{
			// In Robot geometry mode, closing is allowed only when no edit field is still enabled.
			if (this.controlRsaGeom != null && IsGeometryDefinition())
				SetCanClose(this.controlRsaGeom.HasNoEnabledEdit());

			// In the SOLRADEX host, running depends on whether the handler can add the element to the
			// host system.
			if (this.UsingInSolradex3Ext)
			{
				return ((ColumnReinforcement.Detailing.ReinforcementExtension)this.GetContextHandler()).AddElementToSystem();
			}
			else
			{
				return base.OnCanRun();
			}
		}

		/// <summary>
		/// Called on various Canxxxx events
		/// </summary>
		/// <returns></returns>
		public override bool OnCanClose()
		{
			return base.OnCanClose();
		}

		/// <summary>
		/// Called when the extension is being closed
		/// </summary>
		/// <remarks>
		/// <para>
		/// Closes the extension. Release data and other memory consuming objects not needed when the extension is not running
		/// This function will be called automatically when needed. Do not call directly from outside this class.
		/// </para>
		/// <para>This method is called automatically when the extension is loaded.</para>
		/// </remarks>
		public override void OnClose()
		{
			if (!this.UsingInSolradex3Ext)
			{
				// The Revit handler releases its resources before base.OnClose tears down the
				// extension.
				ColumnRebarExtension backction = this.GetContextHandler() as ColumnRebarExtension;
				if (backction != null)
				{
					backction.ReleaseResources();
				}
			}

			// Call the base method
			base.OnClose();
			// Controls are disposed explicitly only in API context. In interactive runs they are
			// left to the form's own lifetime.
			if (this.ThisApplication.ThisExtension.ExtensionContext.Control.APIContext == true)
			{
				if (controlGeom != null && !controlGeom.IsDisposed)
				{
					controlGeom.Dispose();
				}

				if (controlStirrup != null && !controlStirrup.IsDisposed)
				{
					controlStirrup.Dispose();
				}

				if (controlBars != null && !controlBars.IsDisposed)
				{
					controlBars.Dispose();
				}

				if (controlFormwork != null && !controlFormwork.IsDisposed)
				{
					controlFormwork.Dispose();
				}

				if (controlRsaGeom != null && !controlRsaGeom.IsDisposed)
				{
					controlRsaGeom.Dispose();
				}

				if (controlArbitrary != null && !controlArbitrary.IsDisposed)
				{
					controlArbitrary.Dispose();
				}

				if (controlReinfAreas != null && !controlReinfAreas.IsDisposed)
				{
					controlReinfAreas.Dispose();
				}

				if (controlMountingParts != null && !controlMountingParts.IsDisposed)
				{
					controlMountingParts.Dispose();
				}

				if (extensionControl != null && !extensionControl.IsDisposed)
				{
					extensionControl.Dispose();
				}

				if (extensionForm != null && !extensionForm.IsDisposed)
				{
					extensionForm.Dispose();
				}
			}

			// Data is reset on every close so the next run starts from defaults.
			GetExtensionData().ResetAll();

			// Forces collection and finalizers so released host and control resources are freed as
			// soon as the extension closes.
			GC.Collect();
			GC.WaitForPendingFinalizers();
		}

		/// <summary>
		/// Called when the running cycle starts
		/// </summary>
		/// <remarks>
		/// <para>
		/// Called when this extension is set to run. This method can be called to run all extensions.
		/// </para>
		/// <para>This method is called automatically by the base app / other extensions - do not call directly.</para>
		/// </remarks>
		public override void OnRun()
		{
			// Call the base method
			base.OnRun();

			if (extensionEvaluation != null)
			{
				extensionEvaluation.OnRun();
			}
		}

		/// <summary>
		/// Called just before the results panel is activated
		/// </summary>
		/// <remarks>
		/// <para>
		/// Called just before the results panel is activated.
		/// This method can be called to redraw the results panel.
		/// </para>
		/// <para>This method is called automatically by the base app / other extensions - do not call directly.</para>
		/// </remarks>
		public override void OnShowResults()
		{
			// In Robot geometry mode, focus goes to the first editable field that is still
			// enabled.
			if (controlRsaGeom != null && IsGeometryDefinition())
			{
				REXEditBox edit = controlRsaGeom.FindFirstEnabledEdit();
				if (edit != null)
				{
					edit.Focus();
				}
			}

			base.OnShowResults();
			// Errors are cleared after the results panel is shown, so messages from this run do
			// not carry into the next.
			this.System.SystemBase.Errors.Clear();
		}


		/// <summary>
		/// Called before the specified layout is activated
		/// </summary>
		/// <param name="layout">The requested layout</param>
		/// <returns>True, if the activation is allowed, otherwise False</returns>
		public override bool OnCanActivateLayout(REXLayoutItem layout)
		{
			// Pending grid edits on the mounting parts page are committed before another page is
			// activated, or they would be lost.
			if (Layout.Current != null && "L5" == Layout.Current.Name)
			{
				controlMountingParts.CommitEdits();
			}
			return base.OnCanActivateLayout(layout);
		}

		/// <summary>
		/// Called when a layout is selected
		/// </summary>
		/// <param name="layout">The layout selected</param>
		/// <param name="active">True, if the layout is activated, false if it is deactivated</param>
		public override void OnActivateLayout(REXLayoutItem layout, bool active)
		{
			if (layout == null)
			{
				return;
			}

			// Call the base method
			base.OnActivateLayout(layout, active);

			// Perform as needed
			if (active)
			{
				// The active page name is kept in the data's Comment, and SetDialog reselects it
				// after a reload.
				extensionData.Comment = layout.Name;

				switch (layout.Name)
				{
					case "L1":
						{
							if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
							{
								controlRsaGeom.BindExtension();
							}
							else if (UsingInSolradex3Ext)
							{
								controlFormwork.RefreshContent();
							}
							else
							{
								controlGeom.RefreshContent();
							}
							break;
						}
					case "L2":
						{
							controlStirrup.RefreshContent();
							break;
						}
					case "L3":
						{
							controlBars.CommitChanges();
							break;
						}
					case "L4":
						{
							// The return also skips nothing else, since the switch is the last
							// step.
							if (!this.HasArbitraryLayout())
								return;
							controlArbitrary.SetLayout();
							break;
						}
					case "L5":
						{
							if (!this.HasSecondaryBars())
								return;
							controlMountingParts.ShowControl();
							break;
						}
					case "L6":
						{
							if (this.HasReinfAreas())
							{
								// The other pages are written to the data first, so the area page
								// works from the current section.
								this.OnSetData();
								controlReinfAreas.SetLayout();
							}						
							break;
						}
				}
			}
		}

		/// <summary>
		/// Called when an error is selected in the error dialog
		/// </summary>
		/// <param name="args">The event arguments</param>
		public override void OnErrorSelected(REXErrorsEventArgs args)
		{
			// Call the base method
			base.OnErrorSelected(args);
		}

		/// <summary>
		/// Called to load data
		/// </summary>
		/// <returns>True if the data was loaded successfully, otherwise False.</returns>
		public override bool OnDataLoad()
		{
			// Data is pushed onto the stack so that a rejected load can be undone by the pop in
			// OnDataLoaded.
			return this.System.DataStackPush(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
		}

		/// <summary>
		/// Called after a data file was loaded
		/// </summary>
		/// <param name="bResult">True if the data was loaded successfully, otherwise False.</param>
		public override void OnDataLoaded(bool bResult)
		{
			base.OnDataLoaded(bResult);

			// In API context the loaded data is not checked by the handler and the dialogs are not
			// refilled.
			if (extensionEvaluation != null && !ExtensionContext.Control.APIContext)
			{
				// If the handler rejects the loaded file, the previous data is restored from the
				// stack and the handler is told to roll back. Otherwise the dialogs are refilled
				// from the new data.
				if (extensionEvaluation.OnDataLoaded(bResult))
				{
					SetDialog();
				}
				else
				{
					this.System.DataStackPop(REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeFile);
					extensionEvaluation.OnDataBack();
				}
			}
		}

		/// <summary>
		/// Performs the actual save operations
		/// </summary>
		/// <returns>True if the data was saved successfully, otherwise False.</returns>
		public override bool OnDataSave()
		{
			bool result = base.OnDataSave();
			// Runs after the base save and does not affect the returned result.
			OnSetData();
			return result;
		}

		public override bool OnClear(out bool result)
		{
			// The out value is always true. The return value is false when no handler exists.
			result = true;

			return extensionEvaluation != null && extensionEvaluation.OnClear();
		}

		/// <summary>
		/// Runs the extension in the reinforcement areas mode
		/// </summary>
		public void ActivateAreasMode()
		{
			// The flag is true only during RemoveParametersFromHost, so the areas extension name
			// applies just to that call.
			isAreasExtension = true;
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_REVIT &&
				extensionEvaluation != null)
			{
				((ColumnRebarExtension)extensionEvaluation).RemoveParametersFromHost(this);
			}
			isAreasExtension = false;
			// Afterwards the suppressed flag is always cleared.
			SetSuppressed(false);
		}


		#endregion Virtual Methods

		#region Methods

		/// <summary>
		/// Pushes data from the extension into every page. The section controls are filled first,
		/// then the main form, then the last active page is reselected.
		/// </summary>
		private void SetDialog()
		{
			// Send data down to line controls
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT)
			{
				this.controlRsaGeom.LoadSectionData();
			}
			else if (UsingInSolradex3Ext)
			{
				this.controlFormwork.InitializeFromSettings();
			}
			else
			{
				this.controlGeom.InitializeFromSettings();
			}

			this.controlBars.LoadFromSettings();
			this.controlStirrup.InitializeFromSettings();

			if (this.HasArbitraryLayout())
			{
				controlArbitrary.SetDialog();
			}
			if (this.HasSecondaryBars())
			{
				controlMountingParts.LoadData();
			}
			if (this.HasReinfAreas())
			{
				controlReinfAreas.SetDialog();
			}


			// Send data down to main control
			this.extensionForm.SetDialog();

			// Ensure lastlayout active
			if (extensionData.Comment == "")
			{
				extensionData.Comment = "L1";
			}
			else
			{
				//A control has to be visible and not null to be selected
				REXLayoutItem pSelectionItem = this.Layout.GetItem(extensionData.Comment);
				if (pSelectionItem == null || !pSelectionItem.Visible)
				{
					extensionData.Comment = "L1";
				}
			}

			//Select the last layout
			this.Layout.SelectLayout(extensionData.Comment);
			// SelectLayout alone does not refresh the page, so activation is called directly.
			this.OnActivateLayout(this.Layout.GetItem(extensionData.Comment), true);

			if (UsingInRobotStructural3Ext)
			{
				this.ThisApplication.GetExtension().GetForm().Text = Texts.NameColumn();
			}
		}

		/// <summary>
		/// Called to create the extension
		/// </summary>
		/// <remarks>
		/// <para>
		/// Creates the extension. Creates all the needed objects and runs the extensions if possible by creating data objects (see CreateData) ready for the actual calculation.
		/// </para>
		/// <para>This method is called automatically by the base app / other extensions - do not call directly.</para>
		/// </remarks>
		/// <returns></returns>
		public override bool Create()
		{
			bool result = base.Create();

			return result;
		}

		/// <summary>
		/// Prepares the calculator for the calculations
		/// </summary>
		public override void Setup()
		{
			base.Setup();
		}

		/// <summary>
		/// Called when a command is issued
		/// </summary>
		/// <remarks>
		/// <para>
		/// This method is called by the base app or other extensions as a result of user actions or interaction with other extensions. Specific extensions override this method to handle their commands.
		/// </para>
		/// </remarks>
		/// <param name="cmd"></param>
		/// <returns></returns>
		public override object Command(ref REXCommand cmd)
		{
			return base.Command(ref cmd);
		}

		/// <summary>
		/// Called when an event occurs
		/// </summary>
		/// <remarks>
		/// <para>
		/// This method is called by the base app or other extensions as a result of user actions or interaction with other extensions. Specific extensions override this method to handle their events.
		/// </para>
		/// </remarks>
		/// <param name="revent"></param>
		/// <returns></returns>
		public override object Event(ref REXEvent revent)
		{
			base.Event(ref revent);

			return null;
		}

		/// <summary>
		/// Gets the main control
		/// </summary>
		/// <returns></returns>
		public MainControl GetMainControl()
		{
			// The main control is created lazily on first request and then reused, and GetControl
			// returns this same instance.
			if (ReferenceEquals(this.extensionControl, null))
			{
				this.extensionControl = new MainControl(this);
			}
			return this.extensionControl;
		}

		/// <summary>
		/// Imports reinforcement areas from a CSV file chosen by the user
		/// </summary>
		/// <returns>True, if no errors occur, otherwise False</returns>
		public bool ImportCsvFile()
		{
			REXEnvironment env = new REXEnvironment(RexConstants.GetServiceName());
			OpenFileDialog openFileDialog = new OpenFileDialog();
			string strFile;

			openFileDialog.Filter = Texts.RexCsvFilter();
			openFileDialog.InitialDirectory = env.GetDocumentsLocation();
			if (openFileDialog.ShowDialog(GetControl()) == DialogResult.OK)
			{
				strFile = openFileDialog.FileName;
				string strPath = Path.GetDirectoryName(strFile);
				// Strips a trailing backslash, which GetDirectoryName keeps only for a root folder
				// such as a drive root.
				if (strPath.EndsWith("\\"))
					strPath = strPath.Remove(strPath.Length - 1);
				env.SetDocumentsLocation(strPath);
			}
			else
			{
				return false;
			}

			// A cancelled dialog, an empty name or a missing file return false without touching
			// the area data.
			if (strFile == "")
			{
				return false;
			}
			if (!File.Exists(strFile))
			{
				return false;
			}

			bool result = true;
			// Any read or parse failure, including a missing area control, ends in false and is
			// not reported to the user.
			try
			{
				string str = File.ReadAllText(strFile);
				GetReinfAreasControl().PasteFromCsv(str, strFile);
			}
			catch (Exception)
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Gets the dialog/control with All Tabs or the main Extension Dialog
		/// </summary>
		/// <returns></returns>
		public override REXExtensionForm GetForm()
		{
			// The form is created lazily and then reused. OnCreateLayout and SetDialog assume it
			// already exists.
			if (ReferenceEquals(this.extensionForm, null))
			{
				this.extensionForm = new MainForm(this);
			}
			return this.extensionForm;
		}

		/// <summary>
		/// Gets the dialog/control with All Tabs or the main Extension Dialog
		/// </summary>
		/// <returns></returns>
		public override REXExtensionControl GetControl()
		{
			return GetMainControl();
		}

		/// <summary>
		/// Gets the data object
		/// </summary>
		/// <returns></returns>
		public ColumnReinforcementData GetExtensionData()
		{
			return this.extensionData;
		}

		/// <summary>
		/// Gets the results object
		/// </summary>
		/// <returns></returns>
		public ColumnReinforcementResults.ResultStore GetResultStore()
		{
			return this.extensionResults;
		}

		/// <summary>
		/// Gets the value of whether this extension needs an arbitrary section window
		/// </summary>
		public bool HasArbitraryLayout()
		{
			return this.hasArbitrary;
		}

		/// <summary>
		/// Sets the values of whether this extension needs an arbitrary section window
		/// </summary>
		/// <param name="val"></param>
		public void SetHasArbitraryLayout(bool val)
		{
			this.hasArbitrary = val;
		}

		/// <summary>
		/// Gets the value of whether this extension supports reinforcement areas
		/// </summary>
		public bool HasReinfAreas()
		{
			return this.hasReinfAreas;
		}

		/// <summary>
		/// Sets the values of whether this extension supports reinforcement areas
		/// </summary>
		/// <param name="val"></param>
		public void SetHasReinfAreas(bool val)
		{
			this.hasReinfAreas = val;
		}

		/// <summary>
		/// Gets the suppressed flag
		/// </summary>
		public bool IsSuppressed()
		{
			return this.isSuppressed;
		}

		/// <summary>
		/// Sets the suppressed flag
		/// </summary>
		/// <param name="val"></param>
		public void SetSuppressed(bool val)
		{
			this.isSuppressed = val;
		}

		/// <summary>
		/// Gets the value of whether this extension shows the mounting parts window
		/// </summary>
		public bool HasSecondaryBars()
		{
			return this.hasSecondaryBars;
		}

		/// <summary>
		/// Sets the value of whether this extension shows the mounting parts window
		/// </summary>
		/// <param name="val"></param>
		public void SetHasSecondaryBars(bool val)
		{
			this.hasSecondaryBars = val;
		}

		/// <summary>
		/// Gets the results object
		/// </summary>
		/// <returns></returns>
		public override REXResults GetResults()
		{
			return this.extensionResults;
		}

		/// <summary>
		/// Gets the data object
		/// </summary>
		/// <returns></returns>
		public override REXData GetData()
		{
			return this.extensionData;
		}

		/// <summary>
		/// Returns the API object of this extension
		/// </summary>
		/// <returns></returns>
		public override object GetAPI()
		{
			// The API object is built once on first request and then reused.
			if (this.extensionApi == null)
			{
				this.extensionApi = new ExtensionAPI(this);
			}
			return this.extensionApi;
		}

		/// <summary>
		/// Gets whether the extension runs in the geometry definition mode of Robot
		/// </summary>
		/// <returns></returns>
		public bool IsGeometryDefinition()
		{
			// Only true in Robot, after an "RCT:GEOM" command has switched the mode.
			return ThisApplication.Context2.Product.Type == REXInterfaceType.RIT_ROBOT && this.robotContextMode == RobotContextMode.eGEOM_DEFINITION;
		}

		/// <summary>
		/// Checks the section geometry control
		/// </summary>
		/// <returns></returns>
		public bool ValidateGeometryControl()
		{
			// Always false outside Robot, where the section geometry control does not exist.
			return controlRsaGeom != null && controlRsaGeom.HasNoEnabledEdit();
		}

		/// <summary>
		/// Enables or disables the input controls
		/// </summary>
		public void SetControlsEnabled(bool bEnable)
		{
			if (controlBars != null)
			{
				controlBars.SetPanelEnabled(bEnable);
			}

			if (controlStirrup != null)
			{
				controlStirrup.SetControlsEnabled(bEnable);
			}

			if (controlReinfAreas != null)
			{
				controlReinfAreas.EnableControls(bEnable);
			}
		}

		/// <summary>
		/// Gets the message text for a calculation error
		/// </summary>
		/// <returns>True if the error stops the calculation</returns>
		public bool TryGetErrorMessage(TypedException options, out string strError)
		{
			// The return value is true when the error must stop the calculation and be shown at
			// once. Unknown kinds give an empty text and count as non-blocking.
			switch (options.ErrorType)
			{
				// Protocol warnings are treated as blocking just like protocol errors.
				case ViewKind.ProtocolError:
				case ViewKind.ProtocolWarning:
					{
						strError = Texts.ErrorTypeReinfHook();
						return true;
					}
				case ViewKind.Section:
					{
						strError = Texts.ErrorCheckGeom() + options.Message;
						return false;
					}
				case ViewKind.CheckLicense:
					{
						strError = Texts.ErrorTypeReinfShape();
						return true;
					}
				case ViewKind.ClientError:
					{
						strError = Texts.ErrorElementSpan() + options.Message;
						return false;
					}
			}

			strError = "";
			return false;
		}


		public void ReportErrors(List<TypedException> errors)
		{
			// Without a UI nothing is recorded.
			if (!ExtensionContext.Control.NoUI)
			{
				for (int i = 0; i < errors.Count; i++)
				{
					TypedException pCalcMessage = errors[i];
					string strMessage = "";

					// The first blocking error is shown in a message box and ends the loop.
					// Warnings collected before it stay in the list, and later entries are
					// dropped.
					if (this.TryGetErrorMessage(pCalcMessage, out strMessage))
					{
						this.System.SystemBase.Errors.AddError("MyError", strMessage, null, REXErrorLevel.REXERROR_ERROR);

						MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
							strMessage, Texts.RexModuleDescription(), MessageBoxButtons.OK);
						// The errors dialog is suppressed because the message box has already
						// shown the blocking error.
						ExtensionContext.Control.ShowErrorsDialog = false;
						return;
					}
					else
					{
						this.System.SystemBase.Errors.AddError("MyError", strMessage, null, REXErrorLevel.REXERROR_WARNING);
					}
				}
			}
		}

		public void ReportError(string message, REXErrorLevel iD)
		{
			if (!ExtensionContext.Control.NoUI)
			{
				this.System.SystemBase.Errors.AddError("MyError", message, null, iD);
				if (iD == REXErrorLevel.REXERROR_ERROR)
				{
					MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
						message, Texts.RexModuleDescription(), MessageBoxButtons.OK);
					ExtensionContext.Control.ShowErrorsDialog = false;
				}
				else if (message == "")
				{
					ExtensionContext.Control.ShowErrorsDialog = false;
				}
			}
		}

		/// <summary>
		/// Asks the user whether data saved by a newer version may be used.
		/// </summary>
		/// <returns>True if the user cancelled</returns>
		public bool ConfirmNewerData()
		{
			// Without a UI the newer data is always accepted.
			if (ExtensionContext.Control.NoUI)
				return false;

			string message = this.System.SystemMessage(REXSystem.SystemMesageType.NewerExtensionData);
			// Cleared before asking, so it is reset whichever button the user picks.
			extensionData.DefaultsApplied = false;
			if (MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
				message, Texts.RexModuleDescription(), MessageBoxButtons.OKCancel) == DialogResult.Cancel)
			{
				// On cancel the refusal is logged as information, and the errors dialog is
				// suppressed because the user has already answered.
				this.System.SystemBase.Errors.AddError("MyErrorSerializable", message, null, REXErrorLevel.REXERROR_INFORMATION);
				ExtensionContext.Control.ShowErrorsDialog = false;
				return true;
			}

			return false;
		}

		#endregion

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public BarsPanel GetReinfDetailsControl()
		{
			return this.controlBars;
		}

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public StirrupPanel GetBarsControl()
		{
			return this.controlStirrup;
		}

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public ColumnSectionGeometry.SectionGeometryControl GetGeometryControl()
		{
			return this.controlGeom;
		}

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public UserControlArbitrary GetArbitraryControl()
		{
			return this.controlArbitrary;
		}

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public UserControlReinfAreas GetReinfAreasControl()
		{
			return this.controlReinfAreas;
		}

		/// <summary>
		/// Gets the data control
		/// </summary>
		/// <returns></returns>
		public MountingPartsControl GetSecondaryBarsControl()
		{
			return this.controlMountingParts;
		}

		/// <summary>
		/// Gets the Evaluation class
		/// </summary>
		/// <returns></returns>
		public IDialogHandler GetContextHandler()
		{
			return this.extensionEvaluation;
		}

		/// <summary>
		/// Gets the geometry object
		/// </summary>
		/// <returns></returns>
		public REX.API.Reinforcement.Column.Geometry GetGeometry()
		{
			return geometry;
		}

		/// <summary>
		/// Gets the bars object
		/// </summary>
		/// <returns></returns>
		public REX.API.Reinforcement.Column.Bars GetBars()
		{
			return bars;
		}

		/// <summary>
		/// Gets the stirrup object
		/// </summary>
		/// <returns></returns>
		public REX.API.Reinforcement.Column.Stirrup GetStirrup()
		{
			return stirrup;
		}

		/// <summary>
		/// Gets the reinforcement areas object
		/// </summary>
		/// <returns></returns>
		public REX.API.Reinforcement.Column.ReinforcementAreas GetReinforcementAreas()
		{
			return areaSection;
		}

		/// <summary>
		/// Gets the Last settings used for the calculation
		/// </summary>
		/// <returns></returns>
		public List<object> GetItems()
		{
			return lastCalcSettings;
		}

		/// <summary>
		/// Sets the Last settings used for the calculation
		/// </summary>
		public void SetItems(List<object> p)
		{
			// The list is replaced by reference, not copied.
			lastCalcSettings = p;
		}
	}
}
