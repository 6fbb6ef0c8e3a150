using REX.Common;

namespace REX.DSteelConnB2C.Resources.Dialogs
{
	/// <summary>
	/// The module's results: the joint is designed by the analysis program, which keeps its own
	/// results, so the module stores none of its own.
	/// </summary>
	internal class SteelConnectionResults : REXResults
	{
		public SteelConnectionResults(REXExtension Ext) : base(Ext)
		{
		}
	}
}
