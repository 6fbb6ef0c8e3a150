/*
 * Tracks which owner each numeric id belongs to, keeping one list of ids per owner in a
 * SortedList. Owner keys must be comparable with one another, because SortedList orders them with
 * the default comparer.
 */
using System;
using System.Collections;

namespace ObjectIdTracking
{
    internal class ObjectIdRegistry
    {
        private SortedList entries;

        internal ObjectIdRegistry()
        {
            this.entries = new SortedList();
        }

        internal void Register(object diId, long lId)
        {
            if (!this.entries.ContainsKey(diId))
                this.entries.Add(diId, new ArrayList());
            // An id is stored once per owner, but the same id may be registered under several
            // owners.
            ArrayList dii = (ArrayList)this.entries[diId];

            if (!dii.Contains(lId))
                dii.Add(lId);
        }

        internal bool ContainsId(long lId)
        {
            foreach (ArrayList dii in this.entries.GetValueList())
                if (dii.Contains(lId))
                    return true;

            return false;
        }

        internal void Unregister(long lId)
        {
            object id = this.FindOwner(lId);
            // FindOwner reports "not found" as a boxed int 0, so an unknown id is ignored here.
            if (id is int && (int)id == 0)
                return;
            
            ArrayList dii = (ArrayList)this.entries[id];
            dii.Remove(lId);
            // An owner whose list becomes empty is dropped.
            if (dii.Count == 0)
                this.entries.Remove(id);
        }

        internal object FindOwner(long lId)
        {
            // Owners are scanned in sorted key order, so an id held by several owners resolves to
            // the first of them.
            foreach (object diId in this.entries.GetKeyList())
                if (((ArrayList)this.entries[diId]).Contains(lId))
                    return diId;

            return (object)0;
        }
    }
}
