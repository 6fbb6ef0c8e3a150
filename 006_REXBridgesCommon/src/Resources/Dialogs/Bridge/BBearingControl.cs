using System;
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	/// <summary>
	/// Bearing control.
	/// </summary>
	public class BBearingControl : BElementControl<BBearings>
	{
		/// <summary>
		/// Creates a new instance of the BBearingControl class.
		/// </summary>
		public BBearingControl()
			: base()
		{
		}

		#region Events

		#region OnElementChanged

		/// <summary>
		/// Raises the ElementChanged event.
		/// </summary>
		protected override void OnElementChanged()
		{
			base.OnElementChanged();

			// The title comes from the parent of the bearings, not from the element's own name,
			// and is refreshed on each element change.
			Text = Element.Parent.Name; // setup title	
		}

		#endregion

		#region OnElementNameChanged

		/// <summary>
		/// Handles on the Element NameChanged event.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">Parameters of the event.</param>
		protected override void OnElementNameChanged(object sender, EventArgs e)
		{
			// Responds to the element's name change by showing the parent's name, so it matches
			// OnElementChanged.
			Text = Element.Parent.Name; // setup title
		}

		#endregion

		#endregion
	}

	/// <summary>
	/// Bearing control.
	/// </summary>
	public class BBearingControl2 : BElementControl<BBearingGroup>
	{
		/// <summary>
		/// Creates a new instance of the BBearingControl2 class.
		/// </summary>
		public BBearingControl2()
			: base()
		{
		}

		#region Events

		#region OnElementChanged

		/// <summary>
		/// Raises the ElementChanged event.
		/// </summary>
		protected override void OnElementChanged()
		{
			base.OnElementChanged();

			// A bearing group takes its title from its support.
			Text = Element.Support.Name; // setup title	
		}

		#endregion

		#region OnElementNameChanged

		/// <summary>
		/// Handles on the Element NameChanged event.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">Parameters of the event.</param>
		protected override void OnElementNameChanged(object sender, EventArgs e)
		{
			// Responds to the element's name change by showing the support's name, so it matches
			// OnElementChanged.
			Text = Element.Support.Name; // setup title
		}

		#endregion

		#endregion
	}
}
