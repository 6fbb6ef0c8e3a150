namespace REX.Bridges.Common.Collections
{
	using System.Collections;
	using System.ComponentModel;
	using System.Collections.Generic;
	using System.Runtime.CompilerServices;

	/// <summary>
	/// Will add the BExtension AfterListChanged event to the derived type. 
	/// </summary>
	/// <typeparam name="T"></typeparam>
	public class BBindingList<T> : BindingList<T>, IEnumerable<T>, IEnumerable
	{
		// Private members
		private event ListChangedEventHandler Event_AfterListChanged;

		#region Constructor(s)
		/// <summary>
		/// supportsSorting is accepted but never used.
		/// </summary>
		public BBindingList(bool allowEdit,
			bool allowNew,
			bool allowRemove,
			bool supportsSorting)
		{
			AllowEdit = allowEdit;
			AllowNew = allowNew;
			AllowRemove = allowRemove;
		}

		public BBindingList(IList<T> items,
			bool allowEdit,
			bool allowNew,
			bool allowRemove,
			bool supportsSorting)
			: base(items)
		{
			AllowEdit = allowEdit;
			AllowNew = allowNew;
			AllowRemove = allowRemove;
		}
		#endregion

		/// <summary>
		/// Raises the BindingList&lt;T&gt;.ListChanged event. 
		/// </summary>
		/// <param name="e">A ListChangedEventArgs that contains the event data. </param>
		protected override void OnListChanged(ListChangedEventArgs e)
		{
			// The base ListChanged handlers run first, so AfterListChanged subscribers see the
			// change after them.
			base.OnListChanged(e);
			// Copied to a local so an unsubscribe on another thread cannot null it between the
			// check and the call.
			ListChangedEventHandler the_event = Event_AfterListChanged;
			if (the_event != null) {
				the_event(this, e);
			}
		}

		/// <summary>
		/// Occurs when the list or an item in the list changes. 
		/// </summary>
		public event ListChangedEventHandler AfterListChanged
		{
			// Synchronized locks the instance during add and remove, so subscriptions from several
			// threads do not lose handlers.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add {
				Event_AfterListChanged += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove {
				Event_AfterListChanged -= value;
			}
		}

		IEnumerator<T> IEnumerable<T>.GetEnumerator()
		{
			// Enumerates the inner Items list directly.
			return this.Items.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.Items.GetEnumerator();
		}
	}
}
