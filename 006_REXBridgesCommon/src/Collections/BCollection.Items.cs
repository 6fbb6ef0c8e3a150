namespace REX.Bridges.Common.Collections
{
    using System.Collections.Generic;

    public partial class BCollection<T>
    {
        /// <summary>
        /// Starts the collection with the given items (none when null), raising no change notification.
        /// </summary>
        public BCollection(IEnumerable<T> items)
        {
            if (items != null)
            {
                foreach (T item in items)
                {
                    Items.Add(item);
                }
            }
        }
    }
}
