/*
 * Lists three lookup scopes: local, shared, or all.
 */
namespace LookupEnums
{
	internal static class LookupSettings
	{
		public enum LookupScope
		{
			Local,
			Shared,
			All
		}
	}
}
