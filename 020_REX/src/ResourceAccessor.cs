/// <summary>
/// Creates one shared ResourceProvider on the first lookup and passes each requested name to it,
/// for objects or strings.
/// </summary>
internal class ResourceAccessor
{
	public static ResourceProvider provider;

	public static object GetObject(string name)
	{
		if (provider == null)
		{
			provider = new ResourceProvider();
		}
		return provider.wB0TkkJtA(name);
	}

	public static object GetString(string name)
	{
		if (provider == null)
		{
			provider = new ResourceProvider();
		}
		return provider.ck(name);
	}
}
