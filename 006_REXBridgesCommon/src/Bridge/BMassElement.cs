/*
 * Models a mass element spanning two supports that can be joined to one other mass element, with
 * the link kept in both directions. Setting JoinElement moves this element from the old target's
 * join list into the new target's list. Serialization stores only the target's ID, and on load
 * that ID is resolved back through the bridge. IsOnStation also accepts any station inside the
 * range covered by the cross sections.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Text;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
  public abstract class BMassElement : BSpannedElement
  {
    private BMassElement _joinElement;
    private List<BMassElement> _joinElements = new List<BMassElement>();
    private ReadOnlyCollection<BMassElement> _joinElementsCore;

    /// <summary>
    /// Takes the bridge's abutments [0] and [1] as front and back supports, so the bridge needs at
    /// least two abutments.
    /// </summary>
    public BMassElement(BBridge bridge)
      : base(bridge, bridge.WithAbutments.Abutments [0], bridge.WithAbutments.Abutments [1])
    {
    }

    public BMassElement(BBridge bridge, BSupport frontSupport, BSupport backSupport)
      : base(bridge, frontSupport, backSupport)
    {
    }

    #region Serialization

    protected BMassElement(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      // Assigning through the JoinElementId setter looks the ID up in Bridge; when no mass element
      // matches, JoinElement ends up null.
      JoinElementId = info.GetString("JoinElementId");
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      info.AddValue("JoinElementId", JoinElementId);
    }

    #endregion

    public override string DumpInformation()
    {
      var stringBuilder = new StringBuilder();
      stringBuilder.AppendLine(base.DumpInformation());

      return stringBuilder.ToString();
    }

    public override bool IsOnStation(double station, double skewAngle)
    {
      // Treats the first and last cross-section stations as an inclusive range and needs at least
      // one cross section; outside that range the base test decides.
      if (station >= CrossSections [0].Station && station <= CrossSections [CrossSections.Count - 1].Station)
      {
        return true;
      }

      return base.IsOnStation(station, skewAngle);
    }

    public virtual BMassElement JoinElement
    {
      get
      {
        return _joinElement;
      }

      set
      {
        // Unlinking from the previous target first keeps this element in at most one join list,
        // even when the same target is assigned again.
        if (_joinElement != null)
        {
          _joinElement.JoinElementsCore.Remove(this);
        }

        _joinElement = value;

        if (_joinElement != null)
        {
          _joinElement.JoinElementsCore.Add(this);
        }
      }
    }

    protected virtual List<BMassElement> JoinElementsCore
    {
      get
      {
        if (_joinElements == null)
        {
          _joinElements = new List<BMassElement>();
        }

        return _joinElements;
      }
    }

    public virtual ReadOnlyCollection<BMassElement> JoinElements
    {
      get
      {
        // The read-only wrapper is created once over _joinElements, so later additions through
        // JoinElementsCore show up in it.
        if (_joinElementsCore == null)
        {
          _joinElementsCore = _joinElements.AsReadOnly();
        }

        return _joinElementsCore;
      }
    }

    protected virtual string JoinElementId
    {
      get
      {
        if (JoinElement != null)
        {
          return JoinElement.ID;
        }

        // An unlinked element serializes as an empty ID.
        return string.Empty;
      }

      set
      {
        var massElement = Bridge.GetElementByID(value) as BMassElement;
        JoinElement = massElement;
      }
    }

    public virtual bool UseCrossSectionsBeforeAndAfter
    {
      get
      {
        return true;
      }
    }
  }
}
