/*
 * Defines only a nested enumeration of three scopes: Default, Local and Shared.
 */
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;
using REX.Common.Robot;

namespace Lookup
{
	internal static class LookupScopes
	{
		public enum LookupScope
		{
			Default,
			Local,
			Shared
		}
	}
}
