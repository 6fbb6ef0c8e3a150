/*
 * Standalone start-up. Run builds a REX context with default mode, normal control and no product
 * type, lets the environment load the engine into that context by reference, and then creates and
 * shows the application. It returns true only after Show; any failed step or exception yields
 * false.
 */
using System;
using System.Windows.Forms;
using REX.Common;
using ADWS = Autodesk.REX.Common;
using REX.DInventor2Robot.Resources.Dialogs;

namespace REX.DInventor2Robot
{
	public class ExtensionModule
	{
		#region Variables

		Application mApp;

		#endregion

		#region Constructor

		public ExtensionModule()
		{
		}

		#endregion

		#region Methods

		public bool Run()
		{
			try
			{
				mApp = new Application();
				ADWS.REXContext Context = new ADWS.REXContext();

				Context.Control.Mode = ADWS.REXMode.Default;
				Context.Control.ControlMode = ADWS.REXControlMode.Normal;
				Context.Product.Type = ADWS.REXInterfaceType.None;

				ADWS.REXEnvironment Environment = new ADWS.REXEnvironment();

				if (Environment.LoadEngine(ref Context))
				{
					if (mApp.Create(ref Context))
					{
						mApp.Show();

						return true;
					}
					else
					{
						return false;
					}
				}
				return false;
			}
			catch
			{
				return false;
			}
		}

		#endregion
	}
}
