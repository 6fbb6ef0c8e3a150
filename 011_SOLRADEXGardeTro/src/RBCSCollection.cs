using System;
using System.Collections.Generic;


namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// Generic RBCS collection
    /// </summary>
    /// <typeparam name="_T">Type of the collection</typeparam>
    public class RbcsCollection<_T> : System.Collections.CollectionBase
    {
        public RbcsCollection() : base() { }

        /// <summary>
        /// Enable copy
        /// </summary>
        /// <param name="Col">Collection to copy</param>
        public RbcsCollection(RbcsCollection<_T> Col)
            : base()
        {
            for (int i = 0; i < Col.Count; i++)
                this.Add(Col[i]);
        }

        /// <summary>
        /// Collection Index
        /// </summary>
        public _T this[int index]
        {
            get
            {
                // An index out of range throws from the inner list.
                return (_T)List[index];
            }

            set
            {
                List[index] = value;
            }
        }

        /// <summary>
        /// Add item to the end of the collection
        /// </summary>
        /// <param name="value">Item to add</param>
        /// <returns>Inner collection item index</returns>
        public int Add(_T value)
        {
            return List.Add(value);
        }

        /// <summary>
        /// Find index of the speceified item
        /// </summary>
        /// <param name="value">Item to check</param>
        /// <returns>-1 if not found</returns>
        public int IndexOf(_T value)
        {
            // Find the 0 based index of the requested entry.
            return (List.IndexOf(value));
        }

        /// <summary>
        /// Insert new item in the location of the specified item
        /// </summary>
        /// <param name="index">Index to insert item at</param>
        /// <param name="value">Item to insert</param>
        public void Insert(int index, _T value)
        {
            // Insert the item at the correct index.
            if (index > List.Count)
                this.Capacity = index;
            while (List.Count < index)
                List.Add(default(_T));
            List.Insert(index, value);
        }

        /// <summary>
        /// Remove specified item from collection 
        /// </summary>
        /// <param name="value">Item to remove</param>
        public void Remove(_T value)
        {
            // remove the item from Collection
            List.Remove(value);
        }

        /// <summary>
        /// Check whether the collection contains the specified item
        /// </summary>
        /// <param name="value">Item to look for</param>
        /// <returns>bool - true if the item contain in the collection,
        /// else false</returns>
        public bool Contains(_T value)
        {
            // See if the collection contains the object
            return (List.Contains(value));
        }
        #region Not Used
        /// <summary>
        /// The empty overrides keep the base hooks from validating or reacting to changes.
        /// </summary>
        protected override void OnInsert(int index, object value)
        { }

        protected override void OnRemove(int index, object value)
        { }

        protected override void OnSet(int index, object oldValue, object newValue)
        { }

        protected override void OnValidate(object value)
        { }
        #endregion
    }

   
}
