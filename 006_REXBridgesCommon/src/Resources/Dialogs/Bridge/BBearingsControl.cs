using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	/// <summary>
	/// Bearings tab.
	/// </summary>
	public class BBearingsControl : BElementsControl<BBearings, System.Windows.Forms.Control>
	{
		/// <summary>
		/// Creates a new instance of the BBearingsControl class.
		/// </summary>
		public BBearingsControl(BExtension extension)
			: base(extension)
		{
		}

		#region Protected Methods

		#region NewElementControl

		/// <summary>
		/// Create the new Element Control.
		/// </summary>
		/// <returns>New Element Control.</returns>
		protected override IBElementControl<BBearings> NewElementControl(BBearings element)
		{
			// One row control per bearings element; the element is set right after construction,
			// and OnElementChanged then sets the title.
			return new BBearingControl() { Element = element };
		}

		#endregion

		#endregion

		#region Public Properties

		#region Elements

		/// <summary>
		/// Collection of BBearingss.
		/// </summary>
		public override REX.Bridges.Common.Collections.BBindingList<BBearings> Elements
		{
			get
			{
				// The cast assumes the bridge implements IBridgeWithBearings; any other bridge
				// throws InvalidCastException here.
				return ((IBridgeWithBearings)Bridge).Bearings;
			}
		}

		#endregion

		#endregion
	}

	/// <summary>
	/// Bearing2 tab.
	/// </summary>
	public class BBearingsControl2 : BElementsControl<BBearingGroup, System.Windows.Forms.Control>
	{
		/// <summary>
		/// Creates a new instance of the BBearingsControl2 class.
		/// </summary>
		public BBearingsControl2(BExtension extension)
			: base(extension)
		{
		}

		#region Protected Methods

		#region NewElementControl

		/// <summary>
		/// Create the new Element Control.
		/// </summary>
		/// <returns>New Element Control.</returns>
		protected override IBElementControl<BBearingGroup> NewElementControl(BBearingGroup element)
		{
			// One row control per bearing group; setting the element also sets the title from its
			// support.
			return new BBearingControl2() { Element = element };
		}

		#endregion

		#endregion

		#region Public Properties

		#region Elements

		/// <summary>
		/// Collection of BBearingGroups.
		/// </summary>
		public override REX.Bridges.Common.Collections.BBindingList<BBearingGroup> Elements
		{
			get
			{
				// The cast assumes the bridge implements IBridgeWithBearings2; any other bridge
				// throws InvalidCastException here.
				return ((IBridgeWithBearings2)Bridge).BearingGroups;
			}
		}

		#endregion

		#endregion
	}
}
