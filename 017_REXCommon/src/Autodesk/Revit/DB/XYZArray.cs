using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// A collection of items of XYZ
    /// </summary>
    public class XYZArray : List<XYZ>
    {
        /// <summary>
        /// Creates a XYZArray object.
        /// </summary>
        public XYZArray()
        {
        }

        /// <summary>
        /// Copies items from an existing collection.
        /// </summary>
        /// <param name="array"> The collection. </param>
        public XYZArray(IEnumerable<XYZ> array)
        {
            // Copies the references into this list; a null argument throws from AddRange.
            base.AddRange(array);
        }

        /// <summary>
        /// Appends one item at the end of the existing collection.
        /// </summary>
        /// <param name="item"> The item. </param>
        public virtual void Append(XYZ item)
        {
            base.Add(item);
        }

        /// <summary>
        /// Remove all the items in the collection
        /// </summary>
        public void Clear()
        {
            // Hides List.Clear instead of overriding it, but calls the same base behaviour.
            base.Clear();
        }

        /// <summary>
        /// Inserts an item at a specified index of the collection
        /// </summary>
        public virtual void Insert(XYZ item, int index)
        {
            // Argument order is item then index, the reverse of List.Insert; index may equal Count
            // to append.
            base.Insert(index, item);
        }

        /// <summary>
        /// Determines whether the collection is empty.
        /// </summary>
        public virtual bool IsEmpty
        {
            // IsEmpty, Size, get_Item and set_Item mirror Count and the indexer for callers using
            // that naming.
            get { return Count == 0; }
        }

        /// <summary>
        /// Size
        /// </summary>
        public virtual int Size
        {
            get { return Count; }
        }

        /// <summary>
        /// Get Item.
        /// </summary>
        /// <param name="index">the index of value to get</param>
        /// <returns>the item value</returns>
        public virtual XYZ get_Item(int index)
        {
            return this[index];
        }

        /// <summary>
        /// Set Item.
        /// </summary>
        /// <param name="index">the index of value to set</param>
        /// <param name="item">the item value</param>
        public virtual void set_Item(int index, XYZ item)
        {
            this[index] = item;
        }
    }
}
