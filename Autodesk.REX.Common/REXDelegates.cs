// Delegates of the REX engine (Autodesk.REX.Common) that modules use for their messages.

namespace Autodesk.REX.Common
{
	/// <summary>
	/// A message of a module's model to be shown or logged at its level.
	/// </summary>
	public delegate void MessageHandler(string message, REXErrorLevel level);
}
