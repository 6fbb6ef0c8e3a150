/*
 * Read-only wrapper over a list. ToCollection copies it through a new List into an editable
 * BCollection, so edits to the copy leave the wrapped list alone. ToString formats through
 * BCollection.ToString.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace REX.Bridges.Common.Collections
{
  public class BReadOnlyCollection<T> : ReadOnlyCollection<T>
  {
    #region Constructor & Destructor

    public BReadOnlyCollection(IList<T> items)
      : base(items)
    {
    }
    #endregion

    #region Methods

    public virtual BCollection<T> ToCollection()
    {
      BCollection<T> collection = new BCollection<T>(
        new List<T>(this));

      return collection;
    }

    public override string ToString()
    {
      string output = BCollection.ToString<T>(this);

      return output;
    }
    #endregion
  }
}
