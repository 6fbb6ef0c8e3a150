using System.Windows.Forms;

namespace SteelColumnConnections
{
	/// <summary>
	/// Keeps the value being typed in a page across a change of units: before the change the active
	/// form validates its focused box (the value goes to the data in the old units), after it the
	/// form is redrawn with the values in the new units.
	/// </summary>
	internal static class DataFieldManager
	{
		private static Form changingForm;

		public static void BeforeParamsChange()
		{
			changingForm = Form.ActiveForm;
			if (changingForm != null)
			{
				changingForm.Validate();
			}
		}

		public static void AfterParamsChange()
		{
			if (changingForm != null)
			{
				changingForm.Refresh();
				changingForm = null;
			}
		}
	}
}
