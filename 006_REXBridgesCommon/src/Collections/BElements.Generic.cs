using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.ComponentModel;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Collections
{
  public class BElements<T> : BBindingList<T>, IBElements, IBElements<T>
    where T : BElement
  {
    #region Constructor

    public BElements(Boolean allowEdit,
              Boolean allowNew,
              Boolean allowRemove,
              Boolean supportsSorting)
      : base(allowEdit, allowNew, allowRemove, supportsSorting)
    { }

    public BElements(IList<T> items,
              Boolean allowEdit,
              Boolean allowNew,
              Boolean allowRemove,
              Boolean supportsSorting)
      : base(items, allowEdit, allowNew, allowRemove, supportsSorting)
    { }

    #endregion

    #region Methods
    /// <summary>
    /// Provides a readonly collection of this collection.
    /// </summary>
    /// <returns></returns>
    public ReadOnlyCollection<T> AsReadOnly()
    {
      return (new List<T>(this.Items)).AsReadOnly();
    }

    /// <summary>
    /// Gets the <see cref="BElement"/> object that is colliding with the specified station.
    /// </summary>
    /// <param name="station">Station to check for collision.</param>
    /// <param name="skewAngle">Skew angle.</param>
    /// <returns></returns>
    public virtual T GetAtStation(Double station, Double skewAngle)
    {
      foreach (T element in Items)
      {
        if (element.IsOnStation(station, skewAngle))
        {
          return element;
        }
      }
      return null;
    }
    /// <summary>
    /// Gets the <see cref="BSpannedElement"/> that is colliding with the specified cross section.
    /// </summary>
    /// <param name="crossSection">The cross section.</param>
    /// <param name="sideOffset">The side offset.</param>
    /// <returns></returns>
    public virtual T GetAtCrossSection(BCrossSection crossSection, double sideOffset)
    {
      foreach (BSpannedElement element in BEx.AsEnumerable<BSpannedElement>(this.Items))
      {
          if (element.IsOnCrossSection(crossSection,sideOffset))
          {
            return element as T;
          }
      }
      return null;
    }
    #endregion

    event AddingNewEventHandler IBElements.AddingNew
    {
      add
      {
        base.AddingNew += value;
      }
      remove
      {
        base.AddingNew -= value;
      }
    }
  }
}
