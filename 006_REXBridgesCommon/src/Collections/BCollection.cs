namespace REX.Bridges.Common.Collections
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using REX.Bridges.Common.Utilities;

	/// <summary>
	/// Provides the base class for generic, non string, collections (untyped).
	/// </summary>
	public class BCollection : BCollection<object>
	{
		#region Public Fields
		public const string CommaSeparator = ", ";
		public static readonly string NewLineSeparator = Environment.NewLine;
		#endregion

		#region Constructors
		public BCollection()
			: this((IEnumerable)null)
		{
		}

		/// <summary>
		/// Passing null here relies on AsEnumerable accepting null, because the parameterless
		/// constructor forwards a null.
		/// </summary>
		public BCollection(IEnumerable items)
			: base(items.AsEnumerable<object>())
		{
		}

		public BCollection(params object[] items)
			: this((IEnumerable)items)
		{
		}
		#endregion

		#region Shared Methods

		/// <summary>
		/// Same as:  string.Join(separator, items);
		/// </summary>
		public static string ToString<T>(string separator, IList<T> items)
		{
			// NOTE:  I do not use this.ConvertAll<string> in order to pass
			//        the widest list possible ... I could use bases.ConvertAll<string>
			//        but it is cleaner looking the way I have done it here.
			string[] sTemp = new string[items.Count];
			// Null elements give empty entries, as with String.Join. An empty
			// list gives an empty string.
			for (int iIndex = 0; (iIndex < sTemp.Length); iIndex++) {
				sTemp[iIndex] = (items[iIndex] == null) ? null : items[iIndex].ToString();
			}
			string sReturn = String.Join(separator, sTemp);
			return sReturn;
		}

		/// <summary>
		/// Same as:  string.Join(separator, items.ToArray());
		/// </summary>
		public static string ToString<T>(string separator, IEnumerable<T> items)
		{
			IList<T> list = items as IList<T>;
			if (list == null) {
				// Copies the items once so Count and the indexer can be used.
				list = new List<T>(items);
			}
			string sReturn = ToString(separator, list);
			return sReturn;
		}

		/// <summary>
		/// Same as:  ToString(bCollection.DefaultSeparator, items);
		/// </summary>
		public static string ToString<T>(IList<T> items)
		{
			string sReturn = ToString(DefaultSeparator, items);
			return sReturn;
		}

		/// <summary>
		/// Same as:  ToString(bCollection.DefaultSeparator, items);
		/// </summary>
		public static string ToString<T>(IEnumerable<T> items)
		{
			string sReturn = ToString(DefaultSeparator, items);
			return sReturn;
		}
		#endregion

		#region Public Properties
		public static string DefaultSeparator
		{
			// Defaults to one item per line.
			get { return NewLineSeparator; }
		}
		#endregion
	}

	/// <summary>
	/// Intended to be overridden for specialized collections.
	/// </summary>
	/// <remarks>
	/// NOTE:  The one feature not provided by this type of collection
	///        is the opportunity to determine which EventArgs or
	///        ListChanging/ListChanged event to exercise.  This was
	///        purposefully done so that derived types are free to 
	///        handle List Changing/Changed events based on their
	///        own unique requirements.
	/// </remarks>
	public partial class BCollection<T> : System.Collections.ObjectModel.Collection<T>
	{
		#region Private Fields
		private BReadOnlyCollection<T> _ReadOnly;
		private int _MoveIndex = -1;
		#endregion

		#region Constructors
		public BCollection()
			: this((IEnumerable<T>)null)
		{
		}

		public BCollection(params T[] items)
			: this((IEnumerable<T>)items)
		{
		}
		#endregion

		#region Public Methods
		public BReadOnlyCollection<T> AsReadOnly()
		{
			return ReadOnly;
		}

		public void Move(int index, int newIndex)
		{
			T item = this[index];
			_MoveIndex = index;
			try {
				Move(item, newIndex);
			} finally {
				_MoveIndex = -1;
			}
		}

		public void Move(T item, int newIndex)
		{
			MoveItem(item, newIndex);
		}
		#endregion

		#region Protected Methods
		protected override void ClearItems()
		{
			bool cancel;
			// Reset uses -1 for the index, since no single item is affected; a cancel leaves the
			// list unchanged and raises no Changed.
			OnListChanging(ListChangedType.Reset, -1, -1, default(T), out cancel);
			if (cancel == false) {
				base.ClearItems();
				OnListChanged(ListChangedType.Reset, -1, -1, default(T));
			}
		}

		protected override void InsertItem(int index, T item)
		{
			bool cancel;
			OnListChanging(ListChangedType.ItemAdded, index, -1, item, out cancel);
			if (cancel == false) {
				base.InsertItem(index, item);
				OnListChanged(ListChangedType.ItemAdded, index, -1, item);
			}
		}

		protected virtual void MoveItem(T item, int newIndex)
		{
			bool cancel;
			// The index given to Move(int, int) is used when set; otherwise IndexOf finds
			// the first equal item.
			int iIndex = (_MoveIndex >= 0) ? _MoveIndex : this.IndexOf(item);
			OnListChanging(ListChangedType.ItemMoved, newIndex, iIndex, item, out cancel);
			if (cancel == false) {
				// The base remove and reinsert raise no notifications of their own.
				base.RemoveItem(iIndex);
				// newIndex counts positions after the removal; one greater than the last position
				// is accepted and appends.
				base.InsertItem(newIndex, item);
				OnListChanged(ListChangedType.ItemMoved, newIndex, iIndex, item);
			}
		}

		protected override void RemoveItem(int index)
		{
			bool cancel;
			T item = this[index];
			OnListChanging(ListChangedType.ItemDeleted, index, -1, item, out cancel);
			if (cancel == false) {
				base.RemoveItem(index);
				// The item is read before removal so the handlers can still receive it.
				OnListChanged(ListChangedType.ItemDeleted, index, 0, item);
			}
		}

		protected override void SetItem(int index, T item)
		{
			bool cancel;
			OnListChanging(ListChangedType.ItemChanged, index, 0, item, out cancel);
			if (cancel == false) {
				base.SetItem(index, item);
				OnListChanged(ListChangedType.ItemChanged, index, 0, item);
			}
		}
		#endregion

		#region Protected Virtual Methods
		protected virtual void OnListChanged(ListChangedType listChangedType, int index, int oldIndex, T item)
		{
		}

		/// <summary>
		/// Derived types set cancel to true to veto the change; by default the change always goes
		/// ahead.
		/// </summary>
		protected virtual void OnListChanging(ListChangedType listChangingType, int index, int oldIndex, T item, out bool cancel)
		{
			cancel = false;
		}
		#endregion

		#region Public Overrides (Object)
		public override string ToString()
		{
			string sReturn = BCollection.ToString<T>(this);
			return sReturn;
		}
		#endregion

		#region Protected Properties
		protected BReadOnlyCollection<T> ReadOnly
		{
			get {
				if (_ReadOnly == null) {
					// Created once over the inner list, so it is a live view that shows later
					// changes rather than a snapshot.
					_ReadOnly = new BReadOnlyCollection<T>(this.Items);
				}
				return _ReadOnly;
			}
		}
		#endregion
	}
}
