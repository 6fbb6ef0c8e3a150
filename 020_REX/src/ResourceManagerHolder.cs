/*
 * Caches a single resource Manager for the assembly returned by GetAssembly, built on the first
 * request. Language 1 is both the default and the fallback when loading fails.
 */
using REX.Common.Engine;
using System.Reflection;
using Autodesk.Common.AResourcesControl;
using System.Runtime.InteropServices;

[ComVisible(false)]
internal class ResourceManagerHolder
{
	private static Manager manager;
	private static Assembly assembly;

	public static Manager GetDefaultManager()
	{
		return LoadManager("res", 1L);
	}

	public static Manager GetManager(long language)
	{
		return LoadManager("res", language);
	}

	/// <summary>
	/// Name and language only matter on the first call; later calls return the cached manager
	/// whatever they pass.
	/// </summary>
	public static Manager LoadManager(string name, long language)
	{
		if (manager == null)
		{
			manager = new Manager(GetAssembly(), language, name);
			if (!manager.Loaded())
			{
				manager.Language = 1L;
				manager.Load();
			}
		}
		return manager;
	}

	/// <summary>
	/// Uses the executing assembly until SetAssembly stores one, so SetAssembly must come before
	/// the first LoadManager call to take effect.
	/// </summary>
	public static Assembly GetAssembly()
	{
		if (assembly == null)
		{
			return Assembly.GetExecutingAssembly();
		}
		return assembly;
	}

	public static void SetAssembly(Assembly value)
	{
		assembly = value;
	}
}
