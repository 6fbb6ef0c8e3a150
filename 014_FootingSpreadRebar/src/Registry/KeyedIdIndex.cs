/*
 * Groups Int64 ids under sorted keys and finds the key holding a given id. Lookups scan every
 * list, and RemoveId relies on FindKeyOf to find the list it edits.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Registry
{
    using System.Collections;
    internal class KeyedIdIndex
    {
        /// <summary>
        /// Keys are kept sorted, so they must be mutually comparable; a key stays only while its
        /// ArrayList holds ids.
        /// </summary>
        private SortedList idsByKey;

        internal KeyedIdIndex()
        {
            this.idsByKey = new SortedList();
        }

        internal void AddId(System.Object key, Int64 id)
        {
            if (!this.idsByKey.ContainsKey(key))
            {
                this.idsByKey.Add(key, new System.Collections.ArrayList());
            }
            ArrayList ids = (ArrayList)this.idsByKey[key];
            // Duplicates are skipped only within this key; the same id may still sit under other
            // keys.
            if (!ids.Contains(id))
            {
                ids.Add(id);
            }
        }

        internal Boolean ContainsId(System.Int64 id)
        {
            foreach (ArrayList ids in this.idsByKey.GetValueList())
            {
                if (ids.Contains(id))
                {
                    return true;
                }
            }
            return false;
        }

        internal void RemoveId(Int64 id)
        {
            // If several keys hold the id, only the lowest key in sort order loses it.
            Object key = this.FindKeyOf(id);
            if (key != null)
            {
                ArrayList ids = (ArrayList)this.idsByKey[key];
                ids.Remove(id);
                if (ids.Count == 0)
                {
                    this.idsByKey.Remove(key);
                }
            }
        }

        internal System.Object FindKeyOf(Int64 id)
        {
            // Keys are visited in sort order, so the lowest matching key wins; null means no key
            // holds the id.
            foreach (System.Object key in this.idsByKey.GetKeyList())
            {
                if (((ArrayList)this.idsByKey[key]).Contains(id))
                {
                    return key;
                }
            }
            return null;
        }
    }
}
