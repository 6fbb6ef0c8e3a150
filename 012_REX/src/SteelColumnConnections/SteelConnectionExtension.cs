/*
 * Drives the steel column connection dialog in the REX framework. It owns the connection data and
 * results objects, creates the column control and, for base-plate connections, plate and foot
 * controls, and arranges them as layouts L1 to L3. Most steps run only for the DSTEELCONNCOLUMN
 * product, where a JointModel made in OnCreate supplies the connection kind, joint name and Robot
 * application. The framework hooks create dialogs, lay them out and push data, and the run hook
 * then saves the joint. Host text commands prefixed "RASS:" refresh the model and rebuild controls
 * and layouts.
 */
using Autodesk.REX.Common;
using ConnectionModel;
using REX.Common;
using REX.Common.Robot.Layout;
using REX.Common.Robot.Tools;
using REX.DSteelConnColumnC.Resources.Dialogs;
using REX.DSteelConnColumnC.Resources.Strings;
using ResultStore;
using System.Drawing;
using System.Windows.Forms;

namespace SteelColumnConnections
{
	internal sealed partial class SteelConnectionExtension : REXExtension
	{
		private ConnectionData connectionData;

		private SteelResults steelResults;

		private MainForm mainForm;

		private MainControl mainControl;

		private UsrCtrlColumn columnControl;

		private UsrCtrlFoot footControl;

		private UsrCtrlPlate plateControl;

		private JointModel jointModel;

		/// <summary>
		/// This is true only while OnRun saves the joint. During that time the RASS:Refresh text
		/// command is skipped; the other RASS commands still run.
		/// </summary>
		private bool isRunning;

		public UsrCtrlColumn GetColumnControl()
		{
			return this.columnControl;
		}

		public UsrCtrlFoot GetFootControl()
		{
			return this.footControl;
		}

		public UsrCtrlPlate GetPlateControl()
		{
			return this.plateControl;
		}

		public JointModel GetJointModel()
		{
			return this.jointModel;
		}

		/// <summary>
		/// Data and results exist from construction, before any hook, so GetData and GetResults
		/// never return null.
		/// </summary>
		public SteelConnectionExtension(REXApplication App) : base(App)
		{
			this.connectionData = new ConnectionData(this);
			this.steelResults = new SteelResults(this);
		}

		public void RefreshDialogs()
		{
			this.columnControl.SetDialog();
			this.UpdateDialogs();
		}

		/// <summary>
		/// jointModel is created only for DSTEELCONNCOLUMN; for any other product it stays null.
		/// </summary>
		public override void OnCreate()
		{
			base.OnCreate();
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				jointModel = new JointModel(this);
				jointModel.Initialize();
			}
		}

		/// <summary>
		/// mainControl is dereferenced directly, so GetMainControl or GetControl must already have
		/// created it. CreatePlateControls needs jointModel for the column product.
		/// </summary>
		public override void OnCreateDialogs()
		{
			base.OnCreateDialogs();
			this.mainControl.SetImageList();
			this.columnControl = new UsrCtrlColumn(this);
			this.CreatePlateControls();
		}

		/// <summary>
		/// ConstOptions ends as 14336 with the lowest bit added, that is 14337. L1 gets index 0;
		/// UpdateLayouts then adds L2 and L3 after it.
		/// </summary>
		public override void OnCreateLayout()
		{
			base.OnCreateLayout();
			this.columnControl.SetLayout();
			base.OnCreateDialogs();
			this.UI.HideCommand("ToolStripSeparatorBPrint");
			this.UI.HideCommand("ToolStripMenuItemPrint");
			this.Layout.ConstOptions = 14336L;
			this.Layout.ConstOptions |= 1L;
			this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L1", "", Texts.Layout_Column(), 2L, this.columnControl, null, 0));
			this.UpdateLayouts();
		}

		public override void OnSetDialogs()
		{
			base.OnSetDialogs();
			this.RefreshDialogs();
			this.Layout.SelectLayout("L1");
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				this.SetDialogLocation();
			}
		}

		/// <summary>
		/// For the column product, the joint model stores its data only after the controls have
		/// pushed theirs.
		/// </summary>
		public override void OnSetData()
		{
			base.OnSetData();
			this.columnControl.SetData();
			this.UpdateData();
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				this.jointModel.StoreData();
			}
		}

		public override bool OnCanRun()
		{
			return base.RunQuestion(Texts.MessageBox_CaptionQuestion(), Texts.MessageBox_ErrorQuestion());
		}

		public override void OnRun()
		{
			base.OnRun();
			// isRunning brackets SaveJoint so that RASS:Refresh commands arriving during the save
			// are ignored.
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN && this.jointModel != null)
			{
				this.isRunning = true;
				this.jointModel.SaveJoint();
				this.isRunning = false;
			}
		}

		public override void OnShowResults()
		{
			base.OnShowResults();
		}

		public override bool OnCanClose(REXCanCloseType closeType)
		{
			// OK and CanClose requests are accepted at once; every other close type is left to the
			// base class.
			if (REXCanCloseType.OK == closeType || REXCanCloseType.CanClose == closeType)
			{
				return true;
			}
			return base.OnCanClose(closeType);
		}

		public override void OnClose()
		{
			base.OnClose();
		}

		public override void OnActivateLayout(REXLayoutItem layoutItem, bool activate)
		{
			base.OnActivateLayout(layoutItem, activate);
		}

		public override void OnErrorSelected(REXErrorsEventArgs args)
		{
			base.OnErrorSelected(args);
		}

		/// <summary>
		/// Two keys go through typed accessors. Any other key is looked up by name, which yields
		/// null when the key is unknown.
		/// </summary>
		public override string OnGetText(string key)
		{
			if (key == "REX_ModuleDescription")
			{
				return Texts.REX_ModuleDescription();
			}
			if (key == "REX_VersionInfo")
			{
				return Texts.REX_VersionInfo();
			}
			return Texts.ResourceManager.GetString(key);
		}

		public override bool Create()
		{
			return base.Create();
		}

		public override void Setup()
		{
			base.Setup();
		}

		public override object Command(ref REXCommand command)
		{
			// "UserInterface" returns whether to show the interface: for DSTEELCONN only in the
			// SOLRADEXCreate or SOLRADEXModify run contexts, for DSTEELCONNCOLUMN only with an
			// empty run context, otherwise null. This branch returns without calling the base
			// class.
			if (command.Command == REXCommandType.CUSTOMCOMMAND && command.CommandObject is string && (string)command.CommandObject == "UserInterface")
			{
				if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONN)
				{
					return ExtensionContext.Control.RunContext == "SOLRADEXCreate" || ExtensionContext.Control.RunContext == "SOLRADEXModify";
				}
				else
				{
					if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
					{
						return ExtensionContext.Control.RunContext == "";
					}
					return null;
				}
			}
			else
			{
				if (command.Command == REXCommandType.TEXTCOMMAND)
				{
					// A full refresh re-reads the model, creates plate controls if the kind has
					// become BasePlate, then refreshes dialogs, layouts and the dialog position.
					if (!this.isRunning && (string)command.CommandObject == "RASS:Refresh")
					{
						this.jointModel.Refresh();
						this.CreatePlateControls();
						this.RefreshDialogs();
						this.UpdateLayouts();
						this.SetDialogLocation();
					}
					else if ((string)command.CommandObject == "RASS:UpdateParams")
					{
						this.jointModel.Refresh();
						this.RefreshDialogs();
					}
					else if ((string)command.CommandObject == "RASS:CodeChanged")
					{
						this.jointModel.Refresh();
						// A new code that leaves neither BasePlate nor ColumnOnly returns false
						// here, without reaching the base Command.
						switch (this.jointModel.GetConnectionKind())
						{
						case ConnectionData.ConnectionKind.BasePlate:
						case ConnectionData.ConnectionKind.ColumnOnly:
							this.CreatePlateControls();
							this.UpdateDialogs();
							this.UpdateData();
							this.UpdateLayouts();
							break;
						default:
							return false;
						}
					}
					else if ((string)command.CommandObject == "RASS:MaterialsChanged")
					{
						// The steel and concrete name lists are reloaded from the Robot
						// application into the connection data before the dialogs are redrawn.
						RobotDataManagers.LoadSteelMaterials(ref this.connectionData.Steels.Names, this.jointModel.RobotApp);
						RobotDataManagers.LoadConcreteMaterials(ref this.connectionData.Concretes.Names, this.jointModel.RobotApp);
						this.RefreshDialogs();
					}
					else if ((string)command.CommandObject != "RASS:BoltsChanged")
					{
						if ((string)command.CommandObject == "RASS:UnitsChanged")
						{
							this.OnPreferencesChanged();
						}
						else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
						{
							this.columnControl.m_UsrCtrlRobotJointNoName.UpdateJointsNoName();
						}
					}
				}
				return base.Command(ref command);
			}
		}

		public override object Event(ref REXEvent ev)
		{
			return base.Event(ref ev);
		}

		public MainControl GetMainControl()
		{
			if (this.mainControl == null)
			{
				this.mainControl = new MainControl(this);
			}
			return this.mainControl;
		}

		public override REXExtensionForm GetForm()
		{
			if (this.mainForm == null)
			{
				this.mainForm = new MainForm(this);
			}
			return this.mainForm;
		}

		public override REXExtensionControl GetControl()
		{
			return this.GetMainControl();
		}

		/// <summary>
		/// The base preferences change runs between the DataFieldManager before and after calls.
		/// </summary>
		public override void OnPreferencesChanged()
		{
			DataFieldManager.BeforeParamsChange();
			base.OnPreferencesChanged();
			DataFieldManager.AfterParamsChange();
		}

		public ConnectionData GetConnectionData()
		{
			return this.connectionData;
		}

		public SteelResults GetSteelResults()
		{
			return this.steelResults;
		}

		public override REXResults GetResults()
		{
			return this.steelResults;
		}

		public override REXData GetData()
		{
			return this.connectionData;
		}

		/// <summary>
		/// Every error is recorded under the "MyError" id. Only ERROR level also shows a message
		/// box and clears ShowErrorsDialog.
		/// </summary>
		public void AddError(string message, REXErrorLevel level)
		{
			this.System.SystemBase.Errors.AddError("MyError", message, null, level);
			if (level == REXErrorLevel.ERROR)
			{
				MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), message, Texts.REX_ModuleDescription(), MessageBoxButtons.OK);
				this.ExtensionContext.Control.ShowErrorsDialog = false;
			}
		}

		/// <summary>
		/// The current layout's name is remembered, and L2 and L3 are removed. For BasePlate they
		/// are re-added, and the remembered layout is selected again. Example: a user on L3 whose
		/// joint becomes ColumnOnly loses L2 and L3 and lands on L1.
		/// </summary>
		private void UpdateLayouts()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				REXLayoutItem current = this.Layout.Current;
				string text = "";
				if (current != null)
				{
					text = current.Name;
				}
				if (this.Layout.GetItem("L2") != null)
				{
					this.Layout.RemoveLayout("L2");
				}
				if (this.Layout.GetItem("L3") != null)
				{
					this.Layout.RemoveLayout("L3");
				}
				ConnectionData.ConnectionKind connectionKind = this.jointModel.GetConnectionKind();
				if (connectionKind == ConnectionData.ConnectionKind.BasePlate)
				{
					if (this.plateControl != null)
					{
						this.plateControl.SetLayout();
						this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L2", "", Texts.Layout_EndPlate(), 2L, this.plateControl, null, 1));
					}
					if (this.footControl != null)
					{
						this.footControl.SetLayout();
						this.Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "L3", "", Texts.Layout_Foot(), 2L, this.footControl, null, 2));
					}
					this.Layout.Setup();
					if (text.Length > 0)
					{
						this.Layout.SelectLayout(text);
						return;
					}
				}
				else
				{
					this.Layout.SelectLayout("L1");
				}
			}
		}

		/// <summary>
		/// The controls are created on first need and never dropped, so switching back to BasePlate
		/// reuses them.
		/// </summary>
		private void CreatePlateControls()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				ConnectionData.ConnectionKind connectionKind = this.jointModel.GetConnectionKind();
				if (connectionKind == ConnectionData.ConnectionKind.BasePlate)
				{
					if (this.plateControl == null)
					{
						this.plateControl = new UsrCtrlPlate(this);
					}
					if (this.footControl == null)
					{
						this.footControl = new UsrCtrlFoot(this);
					}
				}
			}
		}

		private void UpdateDialogs()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				// The title becomes the ROBOT_ColumnC text, " - ", and the joint name.
				this.mainForm.Text = Texts.ROBOT_ColumnC();
				this.mainForm.Text += " - ";
				this.mainForm.Text += this.jointModel.GetJointName();
				if (this.columnControl != null)
				{
					this.columnControl.SetDialog();
				}
				if (this.jointModel.GetConnectionKind() == ConnectionData.ConnectionKind.BasePlate)
				{
					if (this.plateControl != null)
					{
						this.plateControl.SetDialog();
					}
					if (this.footControl != null)
					{
						this.footControl.SetDialog();
					}
				}
			}
		}

		private void UpdateData()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.DSTEELCONNCOLUMN)
			{
				if (this.columnControl != null)
				{
					this.columnControl.SetData();
				}
				if (this.jointModel.GetConnectionKind() == ConnectionData.ConnectionKind.BasePlate)
				{
					if (this.plateControl != null)
					{
						this.plateControl.SetData();
					}
					if (this.footControl != null)
					{
						this.footControl.SetData();
					}
				}
			}
		}

		/// <summary>
		/// DialogLocation fills DialogPosition by reference from the Robot application, and the
		/// form is then moved there. mainForm must already exist.
		/// </summary>
		public void SetDialogLocation()
		{
			RobotLayout.DialogLocation(this.jointModel.RobotApp, ref this.connectionData.Settings.DialogPosition, false);
			this.mainForm.Location = new Point(this.connectionData.Settings.DialogPosition.X, this.connectionData.Settings.DialogPosition.Y);
		}
	}
}
