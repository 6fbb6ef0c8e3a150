using System.Windows.Forms;
using REX.Common;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
	/// <summary>
	/// Gives a page the look of the module's main control before its boxes are registered: the same
	/// font, so pages built on their own match the ones the engine shows.
	/// </summary>
	internal sealed class LayoutHelper
	{
		private static readonly LayoutHelper instance = new LayoutHelper();

		private LayoutHelper()
		{
		}

		public static LayoutHelper Instance
		{
			get { return instance; }
		}

		public void ApplyLayout(REXExtension extension, Control control)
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
