/*
 * Supplies the job that RobotExtension builds for an Inventor host, answering each IREXExtension
 * hook with a neutral value. Boolean checks return true, OnGetText returns an empty string, and
 * OnCommand and OnEvent return null. As a result, every combination in RobotExtension falls back
 * to its own behavior or the base behavior.
 */
using System;
using REX.Common;
using ADWS = Autodesk.REX.Common;

namespace ProductExtensions
{
	internal class ProductExtension : REX.Common.REXExtensionObject, IREXExtension
	{
		#region Constructor

		public ProductExtension(REXExtension Ext) : base(Ext)
		{
		}

		#endregion

		internal Extension.RobotExtension RobotExtension
		{
			// The cast holds only when the owner passed to the constructor is a RobotExtension.
			get { return (Extension.RobotExtension)this.ThisExtension; }
		}

		public bool OnInitialize()
		{
			return true;
		}

		public void OnCreate()
		{
		}
		public void OnCreateDialogs()
		{
		}

		public void OnCreateLayout()
		{
		}

		public void OnSetDialogs()
		{
		}

		public void OnSetData()
		{
		}

		public void OnShowResults()
		{
		}

		public void OnActivateLayout(REXLayoutItem Item, bool Activate)
		{
		}

		public void OnErrorSelected(Autodesk.REX.Common.REXErrorsEventArgs Error)
		{
		}

		public bool OnCanRun()
		{
			return true;
		}

		public void OnRun()
		{
		}

		public void OnClose()
		{
		}

		public void OnPreferencesChanged()
		{
		}

		public string OnGetText(string Name)
		{
			// An empty string, not null, but RobotExtension treats both as no text and falls back
			// to its resources.
			return "";
		}

		public object OnCommand(ref ADWS.REXCommand Command)
		{
			// Null marks the command as unhandled, so the base extension processes it.
			return null;
		}

		public object OnEvent(ref ADWS.REXEvent Event)
		{
			return null;
		}

		public void OnUpdateDialogs()
		{
		}

		public bool OnDataLoad()
		{
			return true;
		}

		public void OnDataLoaded(bool Complete)
		{
		}

		#region Methods

		public bool OnDataSave()
		{
			return true;
		}

		public void OnDataSaved(bool Complete)
		{
		}

		public bool OnClear(out bool NotifyUser)
		{
		    // Clearing proceeds without asking for the user to be notified.
		    NotifyUser = false;
			return true;
		}

		public bool OnLoadTemplate()
		{
			return true;
		}

		public bool OnSaveTemplate()
		{
			return true;
		}

		public bool OnCanClose()
		{
			return true;
		}

		public bool OnCanClose(REXCanCloseType Type)
		{
			return true;
		}

		#endregion
	}
}
