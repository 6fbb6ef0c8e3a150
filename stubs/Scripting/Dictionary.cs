// Stand-in for the operating system's scripting runtime's Scripting.Dictionary, as far as 016_REX calls it: a keyed list
// over .NET collections, created by ProgId through Visual Basic's CreateObject (under Mono, CreateObject looks
// for a class with this ProgId in the assemblies of the program's folder).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace Scripting
{
    public enum CompareMethod
    {
        BinaryCompare = 0,
        TextCompare = 1,
        DatabaseCompare = 2
    }

    /// <summary>
    /// Keys kept in the order they were added. Numbers of any type compare by value; strings compare by
    /// CompareMode (binary, or text: case ignored). Reading Item of a missing key adds the key with no value.
    /// </summary>
    [ComVisible(true)]
    [ProgId("Scripting.Dictionary")]
    public class Dictionary
    {
        private CompareMethod m_CompareMode = CompareMethod.BinaryCompare;
        private Dictionary<object, object> m_Items;
        private readonly List<object> m_Keys = new List<object>();

        public Dictionary()
        {
            m_Items = new Dictionary<object, object>(new KeyComparer(m_CompareMode));
        }

        public int Count
        {
            get { return m_Keys.Count; }
        }

        /// <summary>How string keys compare; it can change only while the dictionary is empty.</summary>
        public CompareMethod CompareMode
        {
            get { return m_CompareMode; }
            set
            {
                if (m_Keys.Count > 0)
                    throw new InvalidOperationException("CompareMode can change only while the dictionary is empty.");
                m_CompareMode = value;
                m_Items = new Dictionary<object, object>(new KeyComparer(value));
            }
        }

        public object this[object key]
        {
            get
            {
                object value;
                if (!m_Items.TryGetValue(CheckKey(key), out value))
                {
                    Add(key, null);
                    return null;
                }
                return value;
            }
            set
            {
                if (m_Items.ContainsKey(CheckKey(key)))
                    m_Items[key] = value;
                else
                    Add(key, value);
            }
        }

        public void Add(object key, object item)
        {
            if (m_Items.ContainsKey(CheckKey(key)))
                throw new ArgumentException("This key is already associated with an element of this collection.");
            m_Items.Add(key, item);
            m_Keys.Add(key);
        }

        public bool Exists(object key)
        {
            return m_Items.ContainsKey(CheckKey(key));
        }

        public object[] Keys()
        {
            return m_Keys.ToArray();
        }

        public object[] Items()
        {
            object[] items = new object[m_Keys.Count];
            for (int i = 0; i < items.Length; i++)
                items[i] = m_Items[m_Keys[i]];
            return items;
        }

        public void Remove(object key)
        {
            if (!m_Items.Remove(CheckKey(key)))
                throw new ArgumentException("The key is not in the dictionary.");
            IEqualityComparer<object> comparer = m_Items.Comparer;
            m_Keys.RemoveAt(m_Keys.FindIndex(k => comparer.Equals(k, key)));
        }

        public void RemoveAll()
        {
            m_Items.Clear();
            m_Keys.Clear();
        }

        private static object CheckKey(object key)
        {
            if (key == null)
                throw new ArgumentNullException("key");
            return key;
        }

        private sealed class KeyComparer : IEqualityComparer<object>
        {
            private readonly StringComparer m_Strings;

            public KeyComparer(CompareMethod mode)
            {
                m_Strings = mode == CompareMethod.BinaryCompare ? StringComparer.Ordinal : StringComparer.OrdinalIgnoreCase;
            }

            public new bool Equals(object x, object y)
            {
                if (IsNumber(x) && IsNumber(y))
                    return Convert.ToDouble(x, CultureInfo.InvariantCulture) == Convert.ToDouble(y, CultureInfo.InvariantCulture);
                string sx = x as string, sy = y as string;
                if (sx != null && sy != null)
                    return m_Strings.Equals(sx, sy);
                return object.Equals(x, y);
            }

            public int GetHashCode(object obj)
            {
                if (IsNumber(obj))
                    return Convert.ToDouble(obj, CultureInfo.InvariantCulture).GetHashCode();
                string s = obj as string;
                if (s != null)
                    return m_Strings.GetHashCode(s);
                return obj.GetHashCode();
            }

            private static bool IsNumber(object o)
            {
                return o is byte || o is sbyte || o is short || o is ushort || o is int || o is uint
                    || o is long || o is ulong || o is float || o is double || o is decimal;
            }
        }
    }
}
