/*
 * Lists a bridge's piers and creates one pier control for each. The list comes from casting the
 * bridge to the piers interface.
 */
using System.Windows.Forms;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	public class BPiersControl : BElementsControl<BPier, Control>
	{
		public BPiersControl( BExtension extension )
			: base( extension )
		{
		}

		#region Protected

		protected override IBElementControl<BPier> NewElementControl( BPier element )
		{
			// The element is set through the initializer, after construction.
			return new BPierControl() { Element = element };
		}

		#endregion

		#region Public-Interface

		#region Properties

		public override BBindingList<BPier> Elements
		{
			get
			{
				// A bridge without piers support makes this cast throw InvalidCastException.
				return ( (IBridgeWithPiers)this.Bridge ).Piers;
			}
		}

		#endregion

		#endregion
	}
}
