// Stand-in for the BIM host's API: Autodesk.Revit.Collections.Array, the old untyped list.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.Collections
{
    public class Array : IEnumerable
    {
        private readonly List<object> m_items = new List<object>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(object item) { m_items.Add(item); }
        public object get_Item(int index) { return m_items[index]; }
        public object Item(int index) { return m_items[index]; }
        public void Clear() { m_items.Clear(); }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }
}
