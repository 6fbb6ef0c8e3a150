using System.Windows.Forms;
using REX.Common;

namespace LayoutHelpers
{
	/// <summary>
	/// Gives a page or sub-panel the look of the module's main control before its boxes are
	/// registered: the same font, so panels built on their own match the pages the engine shows.
	/// </summary>
	internal static class LayoutHelper
	{
		public static void ApplyLayout(REXExtension extension, Control control)
		{
			if (extension == null || control == null)
			{
				return;
			}
			Control mainControl = extension.GetControl();
			if (mainControl == null || object.ReferenceEquals(mainControl, control))
			{
				return;
			}
			control.Font = mainControl.Font;
		}
	}
}
