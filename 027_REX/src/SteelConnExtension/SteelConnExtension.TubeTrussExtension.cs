/*
 * A REX extension for a tube truss connection, driven by the framework through overridden
 * lifecycle hooks (create, dialogs, layout, data, run, close) and through commands. It owns the
 * data and results objects, a main form and main control created on first request, and three page
 * controls: geometry, diagonals and brackets. Only when the host is TS does it create a connector
 * that reads the model on create, writes it on run, and reloads it on refresh-style commands. The
 * page controls are built in OnCreateDialogs and must exist before layout, data or dialog updates
 * touch them. The TS-only steps use that connector.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using REX.DSteelConnTubeTruss.Resources.Dialogs;
using REX.DSteelConnTubeTruss.Resources.Strings;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;
using REX.Common.Robot;
using REX.Common.Robot.Tools;
using REX.DSteelConnTubeTruss;
using RobotOM;
using REX.DSteelConnTubeTruss.Resources;
using Results;
using SteelTubeTruss;

namespace SteelConnExtension
{
	internal sealed class TubeTrussExtension : REXExtension
	{
		public UsrCtrlGeometry GeometryControl;

		private Data tubeData;

		private TrussResults results;

		private MainForm mainForm;

		private MainControl mainControl;

		private UsrCtrlDiagonals diagonalsControl;

		private UsrCtrlBrackets bracketsControl;

		private TubeTrussConnectionExtension robotConnector;

		/// <summary>
		/// Set only while the model is written in OnRun, so a RASS:Refresh command that arrives
		/// meanwhile skips reloading.
		/// </summary>
		private bool isRunning;

		public TubeTrussConnectionExtension GetRobotConnector()
		{
			return robotConnector;
		}

		public UsrCtrlGeometry GetGeometryControl()
		{
			return GeometryControl;
		}

		public UsrCtrlDiagonals GetDiagonalsControl()
		{
			return diagonalsControl;
		}

		public UsrCtrlBrackets GetBracketsControl()
		{
			return bracketsControl;
		}

		public TubeTrussExtension(REXApplication App)
			: base(App)
		{
			tubeData = new Data(this);
			results = new TrussResults(this);
		}

		/// <summary>
		/// Reads joint info and profiles from the connector, so it needs the connector that
		/// OnCreate makes under TS.
		/// </summary>
		public void UpdateDialogs()
		{
			GeometryControl.SetDialog(GetRobotConnector().GetJointInfo(), GetRobotConnector().GetFlangeProfile(), GetRobotConnector().GetPostProfile());
			diagonalsControl.SetDialog(GetRobotConnector().GetJointInfo(), GetRobotConnector().GetDiagLeftLowerProfile(), GetRobotConnector().GetDiagLeftUpperProfile(), GetRobotConnector().GetDiagRightUpperProfile());
			bracketsControl.SetDialog();
			UpdateTitle();
		}

		public override void OnCreate()
		{
			base.OnCreate();
			if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS)
			{
				robotConnector = new TubeTrussConnectionExtension(this);
				robotConnector.ReadModelWithErrors();
			}
		}

		public override void OnCreateDialogs()
		{
			base.OnCreateDialogs();
			// This uses the field, so GetControl or GetMainControl must already have created the
			// main control.
			mainControl.SetImageList();
			GeometryControl = new UsrCtrlGeometry(this);
			bracketsControl = new UsrCtrlBrackets(this);
			diagonalsControl = new UsrCtrlDiagonals(this);
		}

		public override void OnCreateLayout()
		{
			base.OnCreateLayout();
			GeometryControl.SetLayout();
			diagonalsControl.SetLayout();
			bracketsControl.SetLayout();
			diagonalsControl.Visible = false;
			bracketsControl.Visible = false;
			base.OnCreateDialogs();
			UI.HideCommand("ToolStripSeparatorBPrint");
			UI.HideCommand("ToolStripMenuItemPrint");
			Layout.ConstOptions = 14336L;
			Layout.ConstOptions |= 1L;
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Geometry", "", Texts.GetLayoutGeometry(), 2L, GeometryControl, null, 0));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Diagonals", "", Texts.GetLayoutDiagonals(), 2L, diagonalsControl, null, 1));
			Layout.AddLayout(new REXLayoutItem(REXLayoutItem.LayoutType.Layout, "Brackets", "", Texts.GetLayoutBrackets(), 2L, bracketsControl, null, 2));
			// A tube type of 0 hides the Diagonals page.
			if ((int)GetTubeData().global.tubeType == 0)
			{
				Layout.GetItem("Diagonals").Visible = false;
				Layout.Update();
			}
			// Flange section shape codes 36 and 93 hide the Brackets page.
			if (GetTubeData().flange.section.shapeType == 36 || GetTubeData().flange.section.shapeType == 93)
			{
				Layout.GetItem("Brackets").Visible = false;
				Layout.Update();
			}
		}

		public override void OnSetDialogs()
		{
			base.OnSetDialogs();
			UpdateDialogs();
			Layout.SelectLayout("L1");
			if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS)
			{
				UpdateDialogLocation();
			}
		}

		public override void OnSetData()
		{
			base.OnSetData();
			GeometryControl.SetData();
			diagonalsControl.SetData();
			bracketsControl.SetData();
			// The controls get their data first; only under TS does the connector then load the
			// extension's data.
			if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS)
			{
				robotConnector.LoadExtensionData();
			}
		}

		public override bool OnCanRun()
		{
			return RunQuestion(Texts.GetMessageBoxCaptionQuestion(), Texts.GetMessageBoxErrorQuestion());
		}

		public override void OnRun()
		{
			base.OnRun();
			// The model is written back only under TS and only when a connector exists.
			if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS && robotConnector != null)
			{
				isRunning = true;
				robotConnector.WriteModelWithErrors();
				isRunning = false;
			}
		}

		public override void OnShowResults()
		{
			base.OnShowResults();
		}

		public override bool OnCanClose(REXCanCloseType CloseType)
		{
			// OK and None close without asking the base class; every other close type defers to
			// it.
			if (REXCanCloseType.OK == CloseType || CloseType == REXCanCloseType.None)
			{
				return true;
			}
			return base.OnCanClose(CloseType);
		}

		public override void OnClose()
		{
			base.OnClose();
		}

		public override void OnActivateLayout(REXLayoutItem Item, bool Activate)
		{
			base.OnActivateLayout(Item, Activate);
		}

		public override void OnErrorSelected(REXErrorsEventArgs Item)
		{
			base.OnErrorSelected(Item);
		}

		/// <summary>
		/// Two keys have dedicated texts. Any other key comes from the Texts resource manager,
		/// which returns null for an unknown key.
		/// </summary>
		public override string OnGetText(string Key)
		{
			if (Key == "REX_ModuleDescription")
			{
				return Texts.GetRexModuleDescription();
			}
			if (Key == "REX_VersionInfo")
			{
				return Texts.GetRexVersionInfo();
			}
			return Texts.ResourceManager.GetString(Key);
		}

		public override bool Create()
		{
			return base.Create();
		}

		public override void Setup()
		{
			base.Setup();
		}

		public override object Command(ref REXCommand Item)
		{
			// Reports whether the user interface is shown: under ST only for SOLRADEXCreate or
			// SOLRADEXModify, under TS only for an empty run context; other hosts return null.
			if (Item.Command == Autodesk.REX.Common.REXCommandType.Integration && Item.CommandObject.GetType().Equals(typeof(string)) && (string)Item.CommandObject == "UserInterface")
			{
				if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.ST)
				{
					if (ExtensionContext.Control.RunContext == "SOLRADEXCreate" || ExtensionContext.Control.RunContext == "SOLRADEXModify")
					{
						return true;
					}
					return false;
				}
				if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS)
				{
					if (ExtensionContext.Control.RunContext == "")
					{
						return true;
					}
					return false;
				}
				return null;
			}
			// Each Modify payload is cast to string, which throws for a non-string object. After
			// any branch, base.Command still runs.
			if (Item.Command == Autodesk.REX.Common.REXCommandType.Modify)
			{
				if (!isRunning && (string)Item.CommandObject == "RASS:Refresh")
				{
					// After a reload with tube type 0, the view leaves Diagonals for L1, because
					// type 0 is the case in which OnCreateLayout hides that page.
					robotConnector.LoadAndReadModel();
					if ((int)GetTubeData().global.tubeType == 0)
					{
						string name = Layout.Current.Name;
						if (name == "Diagonals")
						{
							Layout.SelectLayout("L1");
							Layout.Update();
						}
					}
					UpdateDialogs();
					UpdateDialogLocation();
				}
				else if ((string)Item.CommandObject == "RASS:UpdateParams")
				{
					robotConnector.LoadAndReadModel();
					UpdateDialogs();
				}
				else if ((string)Item.CommandObject == "RASS:CodeChanged")
				{
					robotConnector.LoadAndReadModel();
					UpdateTitle();
				}
				else if ((string)Item.CommandObject == "RASS:MaterialsChanged")
				{
					// Reloads the steel materials into the data's list by reference, then
					// refreshes the pages.
					RobotDataManagers.LoadSteelMaterials(ref tubeData.global.availableMaterials, robotConnector.Application);
					UpdateDialogs();
				}
				else if ((string)Item.CommandObject == "RASS:UnitsChanged")
				{
					OnPreferencesChanged();
				}
				else if ((string)Item.CommandObject == "RASS:UpdateJointsNoName")
				{
					GeometryControl.m_UsrCtrlRobotJointNoName.UpdateJointsNoName();
				}
			}
			return base.Command(ref Item);
		}

		public override object Event(ref REXEvent Item)
		{
			return base.Event(ref Item);
		}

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
		/// Preference changes are wrapped in DFM's before and after calls.
		/// </summary>
		public override void OnPreferencesChanged()
		{
			DFM.BeforeParamsChange();
			base.OnPreferencesChanged();
			DFM.AfterParamsChange();
		}

		public Data GetTubeData()
		{
			return tubeData;
		}

		public TrussResults GetResultsStore()
		{
			return results;
		}

		public override REXResults GetResults()
		{
			return results;
		}

		public override REXData GetData()
		{
			return tubeData;
		}

		/// <summary>
		/// Every error is added to the error list under MyError. A fatal one also shows a message
		/// box and turns off the errors dialog.
		/// </summary>
		public void ShowError(string message, Autodesk.REX.Common.REXErrorLevel level)
		{
			System.SystemBase.Errors.AddError("MyError", message, null, level);
			if (level == Autodesk.REX.Common.REXErrorLevel.Fatal)
			{
				global::System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), message, Texts.GetRexModuleDescription(), global::System.Windows.Forms.MessageBoxButtons.OK);
				ExtensionContext.Control.ShowErrorsDialog = false;
			}
		}

		/// <summary>
		/// Under TS the title becomes the tube text, " - " and the connector's active code.
		/// </summary>
		private void UpdateTitle()
		{
			if (ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.TS)
			{
				mainForm.Text = Texts.GetRobotTube();
				mainForm.Text += " - ";
				mainForm.Text += robotConnector.GetActiveCode();
			}
		}

		/// <summary>
		/// The layout helper fills tubeData.global.Location by reference, and the form then moves
		/// there; mainForm must already exist.
		/// </summary>
		public void UpdateDialogLocation()
		{
			REX.Common.Robot.Layout.RobotLayout.DialogLocation(robotConnector.Application, ref tubeData.global.Location, false);
			mainForm.Location = new Point(tubeData.global.Location.X, tubeData.global.Location.Y);
		}
	}
}
