using REX.Common;

namespace REX.DSteelConnB2G.Resources.Dialogs
{
	/// <summary>
	/// The module's results: the joint is designed by the analysis program, which keeps its own
	/// results, so the module stores none of its own.
	/// </summary>
	internal class ConnectionResults : REXResults
	{
		public ConnectionResults(REXExtension Ext) : base(Ext)
		{
		}
	}
}
