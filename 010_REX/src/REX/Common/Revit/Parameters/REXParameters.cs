/*
 * Binds the shared parameter base to one Revit extension and hands its string load, save and check
 * hooks to the extension's System, while the binding hooks drive that System's progress window.
 * Setup must run first, since every override and wrapper dereferences the stored extension.
 * Regional settings travel through a short-lived REXRevitPreferencesParameters instance that
 * receives an engine event.
 */
using System;
using System.Collections.Generic;
using REXCommon = REX.Common;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Parameters;

namespace REX.Common.Revit.Parameters
{
	/// <summary>
	/// Provides the functionality to access the Revit content parameters set.
	/// </summary>
	public class REXParameters : REXBaseParameters
	{

		// The extension instance reference
		protected REXExtension ThisExtension;

		public REXParameters()
		{
		}

		/// <summary>
		/// Stores the extension before binding, as the hooks the base may call read ThisExtension.
		/// If setup fails, regional settings are not loaded and false is returned.
		/// </summary>
		public virtual bool Setup(REXExtension Ext)
		{
			ThisExtension = Ext;

			Autodesk.Revit.ApplicationServices.Application RevitApp = Ext.Revit.Application();

			bool Result = true;
			// If the first base setup returns false, it runs once more with the same arguments and
			// the second result is kept.
			if (!Setup(RevitApp, Ext.OnGetExtensionName))
				Result = Setup(RevitApp, Ext.OnGetExtensionName);

			if (Result)
				RegionalSettingsLoad();
			return Result;
		}
		/// <summary>
		/// The Ex overloads carry a data mode to the System's Ex methods; the overloads without one
		/// reach the plain methods.
		/// </summary>
		public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
		{
			return ThisExtension.System.LoadFromStringEx(ref Strings, OperationType, DataModeSet);
		}
		public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
		{
			return ThisExtension.System.SaveToStringEx(ref Strings, OperationType, DataModeSet);
		}
		public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType)
		{
			return ThisExtension.System.LoadFromString(ref Strings, OperationType);
		}
		public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType)
		{
			return ThisExtension.System.SaveToString(ref Strings, OperationType);
		}
		public override bool OnCheckExtensionModuleData(ref string[] Strings, REXSystem.DataOperationType OperationType)
		{
			return ThisExtension.System.CheckExtensionModuleData(ref Strings, OperationType);
		}
		public override bool OnCheckExtensionModuleData(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
		{
			return ThisExtension.System.CheckExtensionModuleDataEx(ref Strings, OperationType, DataModeSet);
		}
		/// <summary>
		/// Progress is sized for Length steps; OnStepBinding advances one step per item, and
		/// OnEndBinding zeroes the count before hiding the window.
		/// </summary>
		public override void OnStartBinding(int Length)
		{
			ThisExtension.System.SystemBase.Tools.Progress.Show(ThisExtension.GetWindowForParent(), Length);
			ThisExtension.System.SystemBase.Tools.Progress.Header = ThisExtension.System.SystemBase.Resources.Text("REXInitialization");
			ThisExtension.System.SystemBase.Tools.Progress.Text = ThisExtension.System.SystemBase.Resources.Text("REXParametersBinding");
		}
		public override void OnStepBinding()
		{
			ThisExtension.System.SystemBase.Tools.Progress.Step();
		}
		public override void OnEndBinding()
		{
			ThisExtension.System.SystemBase.Tools.Progress.Steps = 0;
			ThisExtension.System.SystemBase.Tools.Progress.Hide();
		}
		/// <summary>
		/// A fresh preferences set, bound to AppRef and the extension context, receives the change
		/// event, which sets it up and saves regional settings to the project. Returns true
		/// whatever the save did.
		/// </summary>
		public bool RegionalSettingsChanged()
		{
			REXRevitPreferencesParameters p = new REXRevitPreferencesParameters();
			p.Set(AppRef, ThisExtension.Context);

			Autodesk.REX.Common.REXManagerEventArgs args = new Autodesk.REX.Common.REXManagerEventArgs();
			args.Type = REXManagerEventType.EngineChangeRegionalSettings;
			p.HandleManagerEvent(ref args);
			return true;
		}

		/// <summary>
		/// Same pattern with the load event; settings are loaded from the project only if stored
		/// data exists there.
		/// </summary>
		public bool RegionalSettingsLoad()
		{

			REXRevitPreferencesParameters p = new REXRevitPreferencesParameters();
			p.Set(AppRef, ThisExtension.Context);

			Autodesk.REX.Common.REXManagerEventArgs args = new Autodesk.REX.Common.REXManagerEventArgs();
			args.Type = REXManagerEventType.EngineLoadRegionalSettings;
			p.HandleManagerEvent(ref args);

			return true;
		}




		/// <summary>
		/// Each wrapper supplies the extension's Revit application to the matching base overload
		/// and returns its result.
		/// </summary>
		public System.Collections.Generic.Dictionary<int, string> LoadGeneratedElements()
		{
			return LoadGeneratedElements(ThisExtension.Revit.Application());
		}
		public bool SaveGeneratedSelectedElements()
		{
			return SaveGeneratedSelectedElements(ThisExtension.Revit.Application());
		}
		public bool SaveGeneratedElements(System.Collections.Generic.List<int> Elements)
		{
			return SaveGeneratedElements(ThisExtension.Revit.Application(), Elements);
		}
		public bool SaveGeneratedElements(System.Collections.Generic.List<int> Elements, bool VerifyDeleted)
		{
			return SaveGeneratedElements(ThisExtension.Revit.Application(), Elements, VerifyDeleted);
		}
		public bool FreeGeneratedElements(System.Collections.Generic.List<int> Elements)
		{
			return FreeGeneratedElements(ThisExtension.Revit.Application(), Elements);
		}

		public bool ClearGeneratedElements()
		{
			return ClearGeneratedElements(ThisExtension.Revit.Application());
		}
		public bool ClearGeneratedElements(bool All)
		{
			return ClearGeneratedElements(ThisExtension.Revit.Application(), All);
		}
		public bool VerifyGeneratedElements()
		{
			return VerifyGeneratedElements(ThisExtension.Revit.Application());
		}

		/// <summary>
		/// For each selected element, loads, saves and loads again from the element, removes its
		/// data, sets and reads its host id, reads extension ids from the selection, then saves to
		/// and loads from the project; results are not checked.
		/// </summary>
		public void TestSaveLoad()
		{
			Autodesk.Revit.DB.ElementSet selectedBefore = ThisExtension.Revit.UIApplication.ActiveUIDocument.Selection.Elements;

			foreach (Autodesk.Revit.DB.Element e in selectedBefore)
			{
				// Null selection entries are skipped.
				if (e == null)
					continue;

				LoadFromHost(e, REXSystem.DataOperationType.All);
				SaveToHost(e, REXSystem.DataOperationType.All);
				LoadFromHost(e, REXSystem.DataOperationType.All);

				RemoveFromHost(e);
				SetHostId(e, e);
				GetHostId(e);

				GetExtensionsIdFromSelection();

				SaveToProject(REXSystem.DataOperationType.All);
				LoadFromProject(REXSystem.DataOperationType.All);
			}
		}




	}
}
