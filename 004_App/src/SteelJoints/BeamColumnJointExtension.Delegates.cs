using Autodesk.REX.Common;

namespace SteelJoints
{
	internal partial class BeamColumnJointExtension
	{
		/// <summary>Receives the joint's messages (the extension shows them: ShowError).</summary>
		public delegate void MessageHandler(string message, REXErrorLevel level);
	}
}
