/*
 * Parameter set that stores the engine's regional settings in the Revit project under the fixed
 * name AREXPreferences. Set supplies the Revit application and engine context; HandleManagerEvent
 * then reacts to the change or load event by setting up and then saving or loading the project
 * data. The string hooks convert between a single string and the engine's regional settings.
 */
using System;
using Autodesk.Revit.ApplicationServices;
using REX.Common;
using REX.Common.Parameters;
using Autodesk.REX.Common;
using PlatformUtilities;

namespace REX.Common.Revit.Parameters
{
	public class REXRevitPreferencesParameters : REXBaseParameters
	{
		/// <summary>
		/// Engine context from Set or Setup; the hooks below read its engine, so one of those must
		/// run first.
		/// </summary>
		Autodesk.REX.Common.REXContext context;
		public REXRevitPreferencesParameters()
			: base() { }

		public virtual void Set(Autodesk.Revit.ApplicationServices.Application RevitApp,  Autodesk.REX.Common.REXContext context)
		{
			this.context = context;
			AppRef = RevitApp;
		}

		public string OnGetExtensionName(REXExtensionNameContext nameContext)
		{
			return "AREXPreferences";
		}

		public virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, Autodesk.REX.Common.REXContext context)
		{
			this.context = context;
			return this.Setup(RevitApp, this.OnGetExtensionName);
		}

		/// <summary>
		/// Does nothing unless Set has supplied both context and application and the engine
		/// preferences support IREXPreferences2.
		/// </summary>
		public void HandleManagerEvent(ref Autodesk.REX.Common.REXManagerEventArgs e)
		{

			if ( ( context != null ) && ( AppRef != null ) )
			{
				IREXPreferences2 prefence = context.Engine.Preferences as IREXPreferences2;
				if (prefence != null)
				{
					if (e.Type == REXManagerEventType.EngineChangeRegionalSettings)
					{
						Setup(AppRef, context);
						SaveToProject(REXSystem.DataOperationType.All);
					}
					if (e.Type == REXManagerEventType.EngineLoadRegionalSettings)
					{
						// Loading is skipped when the project holds no stored data.
						if (Exists(AppRef))
						{
							Setup(AppRef, context);
							LoadFromProject(REXSystem.DataOperationType.All);
						}
					}
				}
			}
		}

		/// <summary>
		/// Only the first string is used: the regional settings load from it and may rewrite it. A
		/// non-empty result replaces the array with that single string and returns true; otherwise
		/// the method returns false.
		/// </summary>
		public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
		{
			IREXPreferences2 prefence = context.Engine.Preferences as IREXPreferences2;
			if (prefence != null && Strings != null && Strings.Length > 0 && Strings[0] != null)
			{
				string GetString = Strings[0];
				prefence.RegionalSettings.Load(ref GetString);
				if (!String.IsNullOrEmpty(GetString))
				{
					Strings = new string[] { GetString };
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// Saves regional settings into one string; an empty result returns false and leaves
		/// Strings unchanged.
		/// </summary>
		public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
		{
			IREXPreferences2 prefence = context.Engine.Preferences as IREXPreferences2;
			if (prefence != null)
			{
				string GetString = "";
				prefence.RegionalSettings.Save( ref GetString );
				if (!String.IsNullOrEmpty(GetString))
				{
					Strings = new string[] { GetString };
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// The overloads without a data mode always return false.
		/// </summary>
		public override bool OnLoadFromString(ref string[] Strings, REXSystem.DataOperationType OperationType)
		{
			return false;
		}
		public override bool OnSaveToString(ref string[] Strings, REXSystem.DataOperationType OperationType)
		{
			return false;
		}
		/// <summary>
		/// Same progress pattern as the extension parameters, but parented to the window taken from
		/// the context.
		/// </summary>
		public override void OnStartBinding( int Length )
		{
			context.Engine.System.Tools.Progress.Show(PlatformHelper.GetWindowFromContext(context), Length );
			context.Engine.System.Tools.Progress.Header = context.Engine.System.Resources.Text("REXInitialization");
			context.Engine.System.Tools.Progress.Text = context.Engine.System.Resources.Text("REXParametersBinding");
		}
		public override void OnStepBinding()
		{
			context.Engine.System.Tools.Progress.Step();
		}
		public override void OnEndBinding()
		{
			context.Engine.System.Tools.Progress.Steps = 0;
			context.Engine.System.Tools.Progress.Hide();
		}

	}
}
