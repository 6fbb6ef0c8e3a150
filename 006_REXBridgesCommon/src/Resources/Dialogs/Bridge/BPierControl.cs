/*
 * Element control for a single pier, with no behavior of its own.
 */
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	public class BPierControl : BElementControl<BPier>
	{
		public BPierControl() { }
	}
}
