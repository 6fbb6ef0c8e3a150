/*
 * Keeps a static list of resource managers and looks a key up in them in registration order,
 * returning the first non-empty string. Managers that throw are skipped. If none yields text, the
 * value from the last manager that answered is returned (possibly null), or an empty string when
 * none are registered.
 */
using System;
using System.Collections.Generic;
using System.Resources;
using System.Runtime.CompilerServices;

namespace Localization
{
	internal static class ResourceRegistry
	{
		private static List<ResourceManager> ResourceManagers = new List<ResourceManager>();

		public static void RegisterResourceManager(ResourceManager manager)
		{
			ResourceManagers.Add(manager);
		}

		public static string GetLocalizedString(string Key)
		{
			string result = "";
			foreach (ResourceManager item in ResourceManagers)
			{
				try
				{
					result = item.GetString(Key);
					if (result != "" && result != null)
					{
						break;
					}
				}
				catch (Exception)
				{
				}
			}
			return result;
		}
	}
}
