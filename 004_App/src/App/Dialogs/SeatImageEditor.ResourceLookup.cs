namespace App.Dialogs
{
	partial class SeatImageEditor
	{
		/// <summary>Looks a picture of the module's resources up by name (ResourceManager.GetObject).</summary>
		private delegate object ResourceLookup(string name);
	}
}
