using System;
using System.Collections.Generic;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge
{
  /// <summary>Represents analytical model of a bridge object</summary>
  public class BAnalyticalModel : BExtensionChildObject<BElement>
  {
    #region Fields

    private readonly IList<BAnalyticalCurve> _curves;
    private readonly IList<BAnalyticalCurve> _outline;
    private readonly IList<BAnalyticalPoint> _points;

    #endregion

    #region Constructors

    /// <summary>Initializes a new instance of the <see cref="BAnalyticalModel"/> class using the specified parent element, curves and points</summary>
    /// <param name="element">Bridge element to be used as a parent element</param>
    /// <param name="curves">Curves to be included into analytical model</param>
    /// <param name="outline">Curves representing the outline</param>
    /// <param name="points">Points to be included into analytical model</param>
    public BAnalyticalModel(BElement element, IEnumerable<BAnalyticalCurve> curves,
      IEnumerable<BAnalyticalCurve> outline, IEnumerable<BAnalyticalPoint> points)
      : base(element)
    {
      // A null argument leaves the matching list null rather than empty, so Curves, Outline and
      // Points can each return null and callers must check for it.
      if (curves != null)
      {
        #region Process curves

        // An existing BReadOnlyCollection is kept as the same instance; any other sequence is
        // wrapped in a read-only collection.
        _curves = curves as BReadOnlyCollection<BAnalyticalCurve> ??
                  new BReadOnlyCollection<BAnalyticalCurve>(points as List<BAnalyticalCurve> ??
                                                             new List<BAnalyticalCurve>(curves));

        #endregion
      }
      if (outline != null)
      {
        #region Process outline

        _outline = outline as BReadOnlyCollection<BAnalyticalCurve> ??
                  new BReadOnlyCollection<BAnalyticalCurve>(points as List<BAnalyticalCurve> ??
                                                             new List<BAnalyticalCurve>(outline));

        #endregion
      }

      if (points != null)
      {
        #region Process points

        // A List of points is wrapped directly, without being copied, so later changes to that
        // list show through Points.
        _points = points as BReadOnlyCollection<BAnalyticalPoint> ??
                  new BReadOnlyCollection<BAnalyticalPoint>(points as List<BAnalyticalPoint> ??
                                                             new List<BAnalyticalPoint>(points));

        #endregion
      }
    }

    #endregion

    #region Methods

    /// <summary>Returns a string that represents the current object</summary>
    /// <returns>A string that represents the current object</returns>
    public override string ToString()
    {
      // Outline is not included in the text, only curves and points.
      string value = Element.Name;
      if (Curves != null && Curves.Count > 0)
        value += Environment.NewLine + "---Curves---" + Environment.NewLine + Curves;
      if (Points != null && Points.Count > 0)
        value += Environment.NewLine + "---Points---" + Environment.NewLine + Points;
      return value;
    }

    #endregion

    #region Properties

    /// <summary>Gets bridge element to which this instance belongs</summary>
    public BElement Element
    {
      get { return ExtensionParentObject as BElement; }
    }

    /// <summary>Gets a value indicating whether analytical model exists</summary>
    public virtual bool Exists
    {
      // Outline is not counted here, so a model holding only an outline reports that it does not
      // exist.
      get
      {
        return (Curves != null && Curves.Count > 0) || (Points != null && Points.Count > 0);
      }
    }
    
    /// <summary>Gets a value indicating curves in analytical model</summary>
    public IList<BAnalyticalCurve> Curves
    {
      get
      {
        return _curves;
      }
    }

    /// <summary>Gets a value indicating outline in analytical model</summary>
    public IList<BAnalyticalCurve> Outline
    {
      get
      {
        return _outline;
      }
    }

    /// <summary>Gets a value indicating points in analytical model</summary>
    public IList<BAnalyticalPoint> Points
    {
      get
      {
        return _points;
      }
    }

    #endregion
  }
}
