namespace ConnectionSelection
{
	internal partial class ConnectionSelectionPanel
	{
		/// <summary>Loads a picture of the module's resources by name (ResourceManager.GetObject).</summary>
		internal delegate object ImageLoader(string name);
	}
}
