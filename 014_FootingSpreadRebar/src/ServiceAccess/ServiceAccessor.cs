/*
 * Two static lookups share one lazily created LookupClient, each forwarding its key to a different
 * client method.
 */
namespace ServiceAccess
{
	using System.Reflection.Emit;
	using System.Runtime.CompilerServices;

	internal class ServiceAccessor
	{
		/// <summary>
		/// Public, so any code that assigns it changes the client both lookups use.
		/// </summary>
		public static LookupClient SharedService;

		static ServiceAccessor()
		{
		}

		public static object LookupPrimary(string key)
		{
			if (SharedService == null)
			{
				SharedService = new LookupClient();
			}
			return SharedService.KO2dHgjJp(key);
		}

		public static object LookupSecondary(string key)
		{
			if (SharedService == null)
			{
				SharedService = new LookupClient();
			}
			return SharedService.adl(key);
		}
	}
}
