/*
 * After the base setup, sets the application reference to a new FoundationApplication, whose
 * constructor creates the RobotExtension.
 */
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Binary;
using ADWS = Autodesk.REX.Common;
using REX.DInventor2Robot;
using Inventor;

namespace REX.DInventor2Robot
{
	public class Application : REX.Common.REXFoundationApplication
	{
		#region Constructor

		public Application() : base()
		{
		}

		#endregion

		#region Methods

		protected override void OnCreateApplication()
		{
			base.OnCreateApplication();

			ApplicationRef = new FoundationApplication();
		}

		#endregion
	}
}
