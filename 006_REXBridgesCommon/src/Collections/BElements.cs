/*
 * Presents every element of a bridge as one read-only list and relays change notifications from
 * the element collections registered with it. Count, the indexer, Contains, IndexOf and
 * enumeration each rebuild a collection from Bridge.GetElements() through BEx. None of these reads
 * use the registered collections. Register subscribes to a collection's AddingNew and ListChanged
 * events. The handlers re-raise those events with this object as sender and with indexes mapped
 * into the aggregate. Mutating IList and ICollection members are routed to an empty read-only
 * collection, which throws NotSupportedException.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.ComponentModel;
using Autodesk.AutoCAD.DatabaseServices;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Utilities;
using System.Runtime.CompilerServices;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Collections
{
  /// <summary>
  /// REX.Bridges collection of all bridge elements present on <see cref="REX.Bridges.Common.Bridge.BBridge"/>.
  /// </summary>
  public class BElements :
    IEnumerable<BElement>,
    ICollection<BElement>,
    IList<BElement>
  {
    #region Fields

    // Conveient API method to throw NotSupportedException.
    // Any BElements methods that modify the collection should throw
    // NotSupportedException since using collection of .NET classes
    // is prohibited and isn't safe.
    protected static readonly BReadOnlyCollection<BElement>
      ExceptionsCollection = new BReadOnlyCollection<BElement>(new BElement[] { });

    // List of 'real' collections.
    private List<IBElements>
      _ElementsCollections = new List<IBElements>();

    /// <summary>
    /// Subscribers added through the ListChanged event; raised only from OnElementsListChanged.
    /// </summary>
    private ListChangedEventHandler
      _ListChanged;

    /// <summary>
    /// Subscribers added through the AddingNew event; raised only from OnElementsAddingNew.
    /// </summary>
    private AddingNewEventHandler
      _AddingNew;

    private readonly BBridge
      _Bridge;

    /// <summary>
    /// Cached view of _ElementsCollections. ReadOnlyCollection wraps the list rather than copying
    /// it, so later Register and Unregister calls show through this view.
    /// </summary>
    private ReadOnlyCollection<IBElements>
      m_Elements;
    #endregion

    #region Constructor & Destructor

    /// <summary>
    /// The bridge is not checked for null. Every read dereferences it, so a null bridge fails only
    /// at the first read.
    /// </summary>
    public BElements(BBridge bridge)
    {
      _Bridge = bridge;
    }
    #endregion

    #region Methods

    /// <summary>
    /// Skips a collection that is already registered, so its handlers are never attached twice.
    /// </summary>
    public virtual void Register(IBElements elements)
    {
      if (!ElementsCore.Contains(elements))
      {
        _ElementsCollections.Add(elements);

        elements.AddingNew +=
          new AddingNewEventHandler(OnElementsAddingNew);

        elements.ListChanged +=
          new ListChangedEventHandler(OnElementsListChanged);
      }
    }

    public virtual void Unregister(IBElements elements)
    {
      if (ElementsCore.Contains(elements))
      {
        _ElementsCollections.Remove(elements);

        // A new delegate to the same instance method on the same target compares equal, so this
        // removes the handler Register attached.
        elements.AddingNew -=
          new AddingNewEventHandler(OnElementsAddingNew);

        elements.ListChanged -=
          new ListChangedEventHandler(OnElementsListChanged);
      }
    }

    /// <summary>
    /// Re-raises with this object as sender and a fresh args object seeded with the inner
    /// NewObject. Whatever NewObject the outer handlers leave is copied back so the inner
    /// collection sees it. With no outer subscribers, the inner args are left untouched.
    /// </summary>
    protected virtual void OnElementsAddingNew(Object sender,
                                               AddingNewEventArgs e)
    {
      AddingNewEventHandler handler = _AddingNew;

      if (handler != null)
      {
        AddingNewEventArgs args =
          new AddingNewEventArgs(e.NewObject);

        handler(this, args);

        e.NewObject = args.NewObject;
      }
    }

    protected virtual void OnElementsListChanged(Object sender,
                                                 ListChangedEventArgs e)
    {
      // Events from a sender that is not IBElements are dropped.
      IList<BElement> eSender = sender as IBElements != null
            ? BEx.AsReadOnly<BElement>((IBElements)sender)
            : null;

      if (eSender != null)
      {
        ListChangedEventArgs args = null;

        if(e.ListChangedType == ListChangedType.ItemAdded ||
            e.ListChangedType == ListChangedType.ItemChanged ||
            e.ListChangedType == ListChangedType.ItemMoved)
        {
          BElement eItem = eSender[e.NewIndex];

          // Translates the inner NewIndex into the aggregate index by looking the item up, which
          // rebuilds the aggregate. An item at inner index 0 that is the fifth bridge element is
          // reported at 4. An item missing from the bridge's elements gives -1.
          int i = this.IndexOf(eItem);

          if(e.ListChangedType == ListChangedType.ItemChanged)
          {
            args = new ListChangedEventArgs(ListChangedType.ItemChanged,
                                            i,
                                            e.PropertyDescriptor);
          }
          else
          {
            // Moves report an old index of -1, so listeners learn only the new position.
            args = new ListChangedEventArgs(e.ListChangedType, i, -1);
          }
        }
        else
        {
          // Deletions, resets and any other kind are forwarded with index -1 instead of the inner
          // index.
          args = new ListChangedEventArgs(e.ListChangedType, -1);
        }

        // Copied to a local before the null check so a concurrent unsubscribe cannot null it
        // between the check and the call.
        ListChangedEventHandler handler = _ListChanged;

        if(args != null && handler != null)
        {
          handler(this, args);
        }
      }
    }

    public virtual BReadOnlyCollection<T> AsReadOnly<T>()
      where T : BElement
    {
      BCollection<T> tCollection = new BCollection<T>(
        BEx.AsEnumerable<T>(BEx.GetAll(this.Bridge.GetElements())));

      return tCollection.AsReadOnly();
    }

    public virtual Boolean Contains(BElement element)
    {
      BCollection<BElement> elementItems = this.ToCollection<BElement>();

      bool contains = elementItems.Contains(element);

      return contains;
    }

    /// <summary>
    /// T is not used: the result counts all BElement items of the bridge.
    /// </summary>
    public virtual Int32 GetCount<T>()
    {
      BCollection<BElement> elementItems = this.ToCollection<BElement>();

      int count = elementItems.Count;

      return count;
    }

    public virtual IEnumerator<T> GetEnumerator<T>()
      where T : BElement
    {
      BCollection<T> collection = this.ToCollection<T>();

      return collection.GetEnumerator();
    }

    /// <summary>
    /// Rebuilds the collection on every call, so a loop over the indexer and Count rebuilds once
    /// per access. The index counts only elements of type T, so GetItem&lt;T&gt;(0) and this[0] can
    /// differ.
    /// </summary>
    public virtual T GetItem<T>(int index)
      where T : BElement
    {
      BCollection<T> tItems = this.ToCollection<T>();

      T element = tItems[index];

      return element;
    }

    public virtual Int32 IndexOf<T>(T element)
      where T : BElement
    {
      BCollection<T> elementItems = this.ToCollection<T>();

      int index = elementItems.IndexOf(element);

      return index;
    }

    public virtual T[] ToArray<T>()
      where T : BElement
    {
      // Copied into a new list, so later changes to the bridge leave the returned array unchanged.
      List<T> tList = new List<T>(
        BEx.AsEnumerable<T>(BEx.GetAll(this.Bridge.GetElements())));

      return tList.ToArray();
    }

    public virtual BCollection<T> ToCollection<T>()
      where T : BElement
    {
      BCollection<T> tCollection = new BCollection<T>(
        BEx.AsEnumerable<T>(BEx.GetAll(this.Bridge.GetElements())));

      return tCollection;
    }

    public virtual List<T> ToList<T>()
      where T : BElement
    {
      List<T> tList = new List<T>(
        BEx.AsEnumerable<T>(BEx.GetAll(this.Bridge.GetElements())));

      return tList;
    }

    /// <summary>
    /// Synchronized accessors lock on this instance while the delegate field is updated.
    /// </summary>
    public event ListChangedEventHandler ListChanged
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { _ListChanged += value; }

      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { _ListChanged -= value; }
    }

    public event AddingNewEventHandler AddingNew
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { _AddingNew += value; }

      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { _AddingNew -= value; }
    }
    #endregion

    #region Properties
    /// <summary>
    /// Bridge owner of this collection.
    /// </summary>
    public virtual BBridge Bridge
    {
      get { return _Bridge; }
    }

    public virtual Int32 Count
    {
      get
      {
        int count = this.GetCount<BElement>();

        return count;
      }
    }

    /// <summary>
    /// Backs the duplicate checks in Register and Unregister.
    /// </summary>
    protected virtual ReadOnlyCollection<IBElements> ElementsCore
    {
      get
      {
        if(m_Elements == null)
        {
          m_Elements = _ElementsCollections.AsReadOnly();
        }
        return m_Elements;
      }
    }

    public virtual BElement this[int index]
    {
      get
      {
        BElement element = this.GetItem<BElement>(index);

        return element;
      }
    }

    #endregion

    #region IList<BElement> Members

    /// <summary>
    /// Uses the generic IndexOf with BElement, so the result agrees with the indexer.
    /// </summary>
    Int32 IList<BElement>.IndexOf(BElement item)
    {
      int index = this.IndexOf(item);

      return index;
    }

    /// <summary>
    /// This and the other mutating members forward to ExceptionsCollection. Its explicit IList and
    /// ICollection implementations throw NotSupportedException, so its empty contents never matter.
    /// </summary>
    void IList<BElement>.Insert(int index, BElement item)
    {
      ((IList<BElement>)ExceptionsCollection).Insert(index, item);
    }

    void IList<BElement>.RemoveAt(int index)
    {
      ((IList<BElement>)ExceptionsCollection).RemoveAt(index);
    }

    BElement IList<BElement>.this[int index]
    {
      get
      {
        BElement element = this.GetItem<BElement>(index);

        return element;
      }
      set
      {
        ((IList<BElement>)ExceptionsCollection)[index] = value;
      }
    }

    #endregion

    #region ICollection<BElement> Members

    void ICollection<BElement>.Add(BElement item)
    {
      ((ICollection<BElement>)ExceptionsCollection).Add(item);
    }

    void ICollection<BElement>.Clear()
    {
      ((ICollection<BElement>)ExceptionsCollection).Clear();
    }

    /// <summary>
    /// Copies all bridge elements as rebuilt at call time. The array needs room from arrayIndex
    /// onward.
    /// </summary>
    void ICollection<BElement>.CopyTo(BElement[] array,
                                      int arrayIndex)
    {
      BCollection<BElement> collection = this.ToCollection<BElement>();

      collection.CopyTo(array, arrayIndex);
    }

    /// <summary>
    /// Reported true to match the members that throw.
    /// </summary>
    Boolean ICollection<BElement>.IsReadOnly
    {
      get { return true; }
    }

    Boolean ICollection<BElement>.Remove(BElement item)
    {
      // Throws NotSupportedException rather than returning false.
      bool removed = ((ICollection<BElement>)
        ExceptionsCollection).Remove(item);

      return removed;
    }

    #endregion

    #region IEnumerable<BElement> Members

    /// <summary>
    /// Both enumerators go through GetEnumerator&lt;BElement&gt;, which rebuilds the collection
    /// when called.
    /// </summary>
    IEnumerator<BElement> IEnumerable<BElement>.GetEnumerator()
    {
      return this.GetEnumerator<BElement>();
    }

    #endregion

    #region IEnumerable Members

    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
    {
      return this.GetEnumerator<BElement>();
    }

    #endregion
  }
}
