/*
 * Combines non-generic list and data-binding contracts for element collections and adds an
 * AddingNew event.
 */
using System.Collections;
using System.ComponentModel;

namespace REX.Bridges.Common.Collections
{
    public interface IBElements : ICollection, IList, IBindingList
    {
          event AddingNewEventHandler AddingNew;
    }
}
