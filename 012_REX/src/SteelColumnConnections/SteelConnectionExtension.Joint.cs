using ConnectionModel;
using REX.DSteelConnColumnC.Resources.Dialogs;

namespace SteelColumnConnections
{
	/// <summary>
	/// The extension's access to the joint open in the analysis program and to the pages that show
	/// the foot: the joint model is both the program context (RobotApp) and the joint data (profile
	/// and connection description).
	/// </summary>
	internal sealed partial class SteelConnectionExtension
	{
		public JointModel GetRobotContext()
		{
			return this.jointModel;
		}

		public JointModel GetJointData()
		{
			return this.jointModel;
		}

		/// <summary>The page whose sketch shows the column on its foot (the column page).</summary>
		public UsrCtrlColumn DialogFoot()
		{
			return this.columnControl;
		}

		/// <summary>The page whose sketch shows the plate on its foot (the end plate page).</summary>
		public UsrCtrlPlate DialogReinforcement()
		{
			return this.plateControl;
		}
	}
}
