/*
 * Describes one bearing in a bearing set: its size, its drawn and analytical geometry, and how it
 * is exported to Revit and Civil3D. Width, height and depth are stored in lazily built length
 * parameters, and every shape is rebuilt from them on each call. Location is also read on each
 * call, as are the station and skew angle of the element that owns the set (the set's parent). The
 * horizontal rectangle feeds both plan curves and drawing. The cross-section outline and the
 * analytical curve and point are produced only for the element's own cross-section. Nested classes
 * pass the dimensions to Revit family paths and to a Civil3D bearing factory.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Extension.Civil3D;
using BridgeStrings = REX.Bridges.Common.Resources.Strings.Bridge;

namespace REX.Bridges.Common.Bridge
{
  /// <summary>Represents bearing</summary>
  [Serializable]
  public class BBearing : BElementChild<BBearingSet>, IBCreatableElement
  {
    #region Fields
    /// <summary>
    /// Shared defaults, copied once by the static constructor and applied to every bearing made
    /// with the public constructor.
    /// </summary>
    private static double _defaultBearingHeight;
    private static double _defaultBearingDepth;
    private static double _defautlBearingWidth;

    private BParameter<IBLength> _widthParameter;
    private BParameter<IBLength> _heightParameter;
    private BParameter<IBLength> _depthParameter;

    /// <summary>
    /// Number shown in Name. It comes from the caller or, after deserialization, from the set's
    /// count plus one.
    /// </summary>
    private Int32 _index;

    #endregion

    #region Constructors

    /// <summary>Initializes a new instance of the <see cref="BBearing"/> class using the specified parent element</summary>
    /// <param name="parentElement">Parent element to be used as a parent</param>
    /// <param name="index" >Index of this instance</param>
    public BBearing(BBearingSet parentElement, Int32 index)
      : base(parentElement)
    {
      _index = index;
      // These setters write through the guarded properties, so each value reaches the real
      // parameter only if it is already listed in Parameters.
      Height = _defaultBearingHeight;
      Depth = _defaultBearingDepth;
      Width = _defautlBearingWidth;
    }

    /// <summary>Initializes a new instance of the <see cref="BBearing"/> class using the serialization parameters</summary>
    public BBearing(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      // The set reads its bearings in their order and adds each once it is read, so the bearings
      // before this one are already in the set.
      _index = Parent.GetBearings().Count + 1;
    }

    #endregion

    static BBearing()
    {
      // The values are copied into fields when the type is first used, so later changes in
      // BDefaultValue do not reach these fields.
      _defaultBearingHeight = BDefaultValue.Bridge.BBearing.DefaultBearingHeight;
      _defaultBearingDepth = BDefaultValue.Bridge.BBearing.DefaultBearingDepth;
      _defautlBearingWidth = BDefaultValue.Bridge.BBearing.DefautlBearingWidth;
    }

    #region Methods

    protected override void OnInitialized()
    {
      // The base initialization runs first, then the element is updated as the Bearing category.
      base.OnInitialized();
      Update(BElementCategory.BElement.Type.Bearing);
    }

    #region Width Parameter

    /// <summary>Gets parameter for width of the bearing</summary>
    protected virtual BParameter<IBLength> WidthParameterCore
    {
      get
      {
        // The parameter is created on first access and reused after that. Its name must match the
        // key later read by the Civil3D export ("Bearings_BearingWidth").
        if (_widthParameter == null)
        {
          _widthParameter = new BParameter<IBLength>(this, "Bearings_BearingWidth", 
                                                    BParameterSymbol.BearingWidth, 
                                                    "Dimensions");
          _widthParameter.RevitXml = true;
          // The validation limits the value with the maximum-length rule bound to this same
          // parameter.
          _widthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_widthParameter));
        }
        return _widthParameter;
      }
    }

    /// <summary>Gets parameter for width of the bearing if it belongs to the parameters of this element</summary>
    private BParameter<IBLength> WidthParameter
    {
      get
      {
        // The core parameter exists even when it is not part of Parameters. In that case reads and
        // writes go to the shared Empty parameter instead.
        if (!Parameters.Contains(WidthParameterCore))
          return BParameter<IBLength>.Empty;
        return WidthParameterCore;
      }
    }

    #endregion

    #region Height Parameter

    /// <summary>Gets parameter for height of the bearing</summary>
    protected virtual BParameter<IBLength> HeightParameterCore
    {
      get
      {
        if (_heightParameter == null)
        {
          // Built the same way as the width parameter, and its name is read again by the Civil3D
          // export.
          _heightParameter = new BParameter<IBLength>(this, "Bearings_BearingHeight", BParameterSymbol.BearingHeight, 
                                                     "Dimensions");
          _heightParameter.RevitXml = true;
          _heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_heightParameter));
        }
        return _heightParameter;
      }
    }

    /// <summary>Gets parameter for height of the bearing if it belongs to the parameters of this element</summary>
    private BParameter<IBLength> HeightParameter
    {
      get
      {
        // Guarded like WidthParameter: the shared Empty parameter stands in when the height
        // parameter is not listed in Parameters.
        if (!Parameters.Contains(HeightParameterCore))
          return BParameter<IBLength>.Empty;
        return HeightParameterCore;
      }
    }

    #endregion

    #region Depth Parameter

    /// <summary>Gets parameter for depth of the bearing</summary>
    protected virtual BParameter<IBLength> DepthParameterCore
    {
      get
      {
        if (_depthParameter == null)
        {
          // Built like width and height. It also gets a ValueChanged handler with an empty body
          // before its validation is added.
          _depthParameter = new BParameter<IBLength>(this, "Bearings_BearingDepth", BParameterSymbol.BearingDepth, 
                                                    "Dimensions");
          _depthParameter.RevitXml = true;
          _depthParameter.ValueChanged += (_, __) => { };
          _depthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_depthParameter));
        }
        return _depthParameter;
      }
    }

    /// <summary>Gets parameter for depth of the bearing if it belongs to the parameters of this element</summary>
    private BParameter<IBLength> DepthParameter
    {
      get
      {
        // Guarded like the other two: when the depth parameter is not in Parameters, Empty is
        // used.
        if (!Parameters.Contains(DepthParameterCore))
          return BParameter<IBLength>.Empty;
        return DepthParameterCore;
      }
    }

    #endregion

    #endregion    

    #region Properties

    public override string Name
    {
      get
      {
        // The name joins the resource label for a bearing, Index, the resource word for "in" and
        // the parent set's name, separated by spaces.
        string parentCode = Parent.Name;
        string inCode = BridgeStrings.BelementTypeName_In;
        return BridgeStrings.ElementName_BBearing +
                    " " + Index + " " + inCode + " " + parentCode;
      }
    }

    #region Azimuth

    /// <summary>Gets azimuth of the element the bearing set belongs to</summary>
    public override double Azimuth
    {
      get
      {
        // Parent is the bearing set, and its parent is the element it belongs to. Because the
        // setter is empty, assigning Azimuth has no effect.
        return Parent.Parent.Azimuth;
      }
      set
      {}
    }
    #endregion

    #region Skew Angle

    /// <summary>Gets skew angle of the element the bearing set belongs to</summary>
    public override double SkewAngle
    {
      get
      {
        // Read from the same grandparent element as Azimuth. Assignments are likewise ignored.
        return Parent.Parent.SkewAngle;
      }
      set { }
    }
    #endregion

    public override double AzimuthCreateValue
    {
      get
      {
        // Creation uses the inherited azimuth described above, not a value stored on the bearing.
        return Azimuth;
      }
    }

    public override bool EnableBElementWithFirstMechanism
    {
      get
      {
        return false;
      }
    }

    public override int Index
    {
      get
      {
        return _index;
      }
    }

    public double Width
    {
      get
      {
        // Width, Height and Depth all go through the guarded parameters, so these properties read
        // and write Empty's value while the real parameter is not registered.
        return WidthParameter.Value;
      }
      set
      {
        WidthParameter.Value = value;
      }
    }

    public double Height
    {
      get
      {
        return HeightParameter.Value;
      }
      set
      {
        HeightParameter.Value = value;
      }
    }

    public double Depth
    {
      get
      {
        return DepthParameter.Value;
      }
      set
      {
        DepthParameter.Value = value;
      }
    }

    /// <summary>See base class</summary>
    public override IEnumerable<IBParameter> GetParameters()
    {
      // Yields the core parameters, creating each on first use, in the order height, width, depth.
      yield return HeightParameterCore;
      yield return WidthParameterCore;
      yield return DepthParameterCore;
    }

    public override bool IsCollection
    {
      get
      {
        return false;
      }
    }

    #region Revit

    /// <summary>Initializes ew Revit element with values from this bridge element</summary>
    protected override IBElementRevit NewRevit()
    {
      IBElementRevit revit = new BBearingRevit(this);
      return revit;
    }

    #endregion

    #region Draw

    public override Boolean Drawable
    {
      get
      {
        // The getter always reports true whatever was assigned. The setter still forwards the
        // value to the base.
        return true;
      }
      set
      {
        base.Drawable = value;
      }
    }

    #region Horizontal Projection

    protected virtual IList<BCurve> BearingCurvesHorizontal()
    {
      // The plan rectangle is built in the skewed cross-section frame at the owner's station.
      // Local X carries ±Depth/2 and local Y carries ±Width/2. For example, Depth 0.4 and Width
      // 0.6 give corners (±0.2, ±0.3, 0), which are rotated and then shifted by Location.
      var skewedCs = this.Bridge.RoadWrapper.GetCrossSection(Parent.Parent.Station, Parent.Parent.SkewAngle);
      BXyz bottomLeft = skewedCs.Rotate(new BXyz(Depth / 2, -Width / 2, 0));
      bottomLeft = bottomLeft + Location;

      BXyz bottomRight = skewedCs.Rotate(new BXyz(Depth / 2, Width / 2, 0));
      bottomRight = bottomRight + Location;

      BXyz topLeft = skewedCs.Rotate(new BXyz(-Depth / 2, -Width / 2, 0));
      // Shift to location
      topLeft = topLeft + Location;

      BXyz topRight = skewedCs.Rotate(new BXyz(-Depth / 2, Width / 2, 0));
      // Shift to location
      topRight = topRight + Location;

      // The four lines form one closed loop, from bottom-left through bottom-right, top-right and
      // top-left back to the start. The list is read-only.
      return (new List<BCurve>{
      new BLine(bottomLeft, bottomRight),
      new BLine(bottomRight, topRight),
      new BLine(topRight, topLeft),
      new BLine(topLeft, bottomLeft)}).AsReadOnly();
    }

    public override IList<IList<BCurve>> GetCurvesHorizontal()
    {
      var curves = new List<IList<BCurve>>();
      var list = BearingCurvesHorizontal();
      // Wraps the single loop in a list of loops. The result is empty if no loop comes back.
      if (list != null && list.Count > 0)
      {
        curves.Add(list);
      }
      return curves.AsReadOnly();
    }

    protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
    {
      base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
      DrawSupportCore(graphics, size, topLeft, bottomRight, brush, pen);
    }

    protected virtual void DrawSupportCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
    {
      // A path is drawn only from more than two curves. It is filled first and then outlined, so
      // the outline sits on top of the fill.
      var list = BearingCurvesHorizontal();
      if (list != null && list.Count > 2)
      {
        var path = list.AsDrawable(size, topLeft, bottomRight);
        graphics.FillPath(brush, path);
        graphics.DrawPath(pen, path);
      }
    }

    #endregion

    #region Cross Section

    private IList<BCurve> BearingCurvesCrossSection()
    {
      var skewedCs = this.Bridge.RoadWrapper.GetCrossSection(Parent.Parent.Station, Parent.Parent.SkewAngle);
      // The corners are built in the same frame as the plan rectangle. Here the +Depth/2 corners
      // are lowered by Height, while the -Depth/2 corners stay at zero.
      BXyz bottomLeft = skewedCs.Rotate(new BXyz(Depth / 2, -Width / 2, -Height));
      bottomLeft = bottomLeft + Location;

      BXyz bottomRight = skewedCs.Rotate(new BXyz(Depth / 2, Width / 2, -Height));
      bottomRight = bottomRight + Location;

      BXyz topLeft = skewedCs.Rotate(new BXyz(-Depth / 2, -Width / 2, 0));
      // Shift to location
      topLeft = topLeft + Location;

      BXyz topRight = skewedCs.Rotate(new BXyz(-Depth / 2, Width / 2, 0));
      // Shift to location
      topRight = topRight + Location;

      // Finds two crossings of the rectangle's edges with the cross-section line, using XY only. A
      // zero vector from GetIntersectionXY counts as no crossing. For each of the two slots the
      // edges are tried in the order bottom, left, right, top. The edge that gave the previous
      // hit, recorded in point, is skipped. The first non-zero result fills the slot.
      BXyz[] intersectionPoints = new BXyz[2]; 
      BXyz v = new BXyz(0, 0, 0);
      int point = 0;
      
      for (int i = 0; i < 2; i++)
      {
        if (point != 1)
        {
          intersectionPoints[i] = BLine.GetIntersectionXY(new BLine(bottomLeft, bottomRight), 
                  new BLine(skewedCs.PointLeft, skewedCs.PointRight));
          if(intersectionPoints[i] != v)
          {
            point = 1;
            continue;
          }
        }
        if (point != 2)
        {
          // Example: if the first slot was filled by this left edge (point = 2), the second pass
          // retries the bottom edge, skips this one, then tries the right and top edges.
          intersectionPoints[i] = BLine.GetIntersectionXY(new BLine(bottomLeft, topLeft),
                  new BLine(skewedCs.PointLeft, skewedCs.PointRight));
          if(intersectionPoints[i] != v)
          {
            point = 2;
            continue;
          }
        }
        if (point != 3)
        {
          intersectionPoints[i] = BLine.GetIntersectionXY(new BLine(topRight, bottomRight),
                  new BLine(skewedCs.PointLeft, skewedCs.PointRight));
          if(intersectionPoints[i] != v)
          {
            point = 3;
            continue;
          }
        }
        if (point != 4)
        {
          intersectionPoints[i] = BLine.GetIntersectionXY(new BLine(topRight, topLeft),
                  new BLine(skewedCs.PointLeft, skewedCs.PointRight));
          if(intersectionPoints[i] != v)
          {
            point = 4;
            continue;
          }
        }
        
      }
      // The two crossings set the horizontal extent. Their smaller X replaces the X of both left
      // corners and their larger X replaces the X of both right corners. Y and Z are kept.
      Double minPoint = Math.Min(intersectionPoints[0].X, intersectionPoints[1].X);
      Double maxPoint = Math.Max(intersectionPoints[0].X, intersectionPoints[1].X);      
      bottomLeft = new BXyz(minPoint, bottomLeft.Y, bottomLeft.Z);
      bottomRight = new BXyz(maxPoint, bottomRight.Y, bottomRight.Z);
      topLeft = new BXyz(minPoint, topLeft.Y, topLeft.Z);
      topRight = new BXyz(maxPoint, topRight.Y, topRight.Z);

      return new List<BCurve>{
      new BLine(bottomLeft, bottomRight),
      new BLine(bottomRight, topRight),
      new BLine(topRight, topLeft),
      new BLine(topLeft, bottomLeft)};
    }

    protected override IList<BAnalyticalCurve> GetAnalyticalCurves(
      BCrossSection crossSection)
    {
      // Analytical results exist only for the element's own cross-section. Station and skew are
      // compared with the tolerant length and angle comparisons. Any other section gets null.
      if (BComparer.EqualsLength(crossSection.Station, CrossSection.Station) &&
          BComparer.EqualsAngle(crossSection.SkewAngle, CrossSection.SkewAngle))
      {
        var top = Location;
        // One vertical line runs from Height below Location up to Location. For example, Location
        // at z = 10 and Height 0.05 give a line from z 9.95 to z 10.
        var bottom = Location.Subtract(new BXyz(0, 0, Height));
        BCurve curve = new BLine(bottom, top);
        BAnalyticalCurve analyticalCurve = new BAnalyticalCurve(this, curve, null);
        return new[] {analyticalCurve};
      }
      return null;
    }

    protected override IList<BAnalyticalCurve> GetOutline(BCrossSection crossSection)
    {
      if (BComparer.EqualsLength(crossSection.Station, CrossSection.Station) &&
          BComparer.EqualsAngle(crossSection.SkewAngle, CrossSection.SkewAngle))
      {
        var l = new List<BAnalyticalCurve>();
        // Each of the four rebuilt cross-section edges is wrapped as an analytical curve owned by
        // this bearing.
        foreach (var curve in BearingCurvesCrossSection())
          l.Add(new BAnalyticalCurve(this, curve, null));
        return l;
      }
      return null;
    }

    protected override IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
    {
      if (BComparer.EqualsLength(crossSection.Station, CrossSection.Station) &&
          BComparer.EqualsAngle(crossSection.SkewAngle, CrossSection.SkewAngle))
      {
        var top = Location;
        // One point marks the bearing top at Location, on the Top side.
        BAnalyticalPoint analyticalPoint = new BAnalyticalPoint(this, top,BElementSide.Top, null);
        return new[] {analyticalPoint};
      }
      return null;
    }
    #endregion

    #region Planes

    /// <summary>See base class method</summary>
    public override IEnumerable<BPlane> GetPlanes()
    {
      // The base planes come first. Five face planes are added after them.
      foreach (BPlane plane in base.GetPlanes())
      {
        yield return plane;
      }
      // The side planes are offset ±Width/2 from the vertical plane and the front and back planes
      // ±Depth/2 from the cross vertical plane. The bottom plane lies Height below the tangent
      // horizontal plane. For example, Width 0.6 gives offsets of 0.3 and -0.3.
      yield return PlaneVerticalPlane.Move(Width/2, BElementSide.LeftVertical);
      yield return PlaneVerticalPlane.Move(-Width/2, BElementSide.RightVertical);
      yield return CrossVerticalPlane.Move(Depth/2, BElementSide.Vertical);
      yield return CrossVerticalPlane.Move(-Depth/2, BElementSide.FrontVertical);
      yield return TangentHorizontalPlane.Move(-Height, BElementSide.BottomHorizontal);
    }
    #endregion

    #region Civil

    /// <summary>Initializes ew Civil3D element with values from this properties</summary>
    protected override IBElementCivil3D NewCivil3D()
    {
      IBElementCivil3D civil3D = new BBearingCivil3D(this);
      return civil3D;
    }

    /// <summary>Representation of REX bridge bearing element for Civil3D</summary>
    protected class BBearingCivil3D : BElementCivil3D<BBearing>
    {
      #region Constructors

      /// <summary>Initializes a ew instance of the <see cref="BBearingCivil3D" /> class using the specified bridge bearing</summary>
      /// <param name="bearing">Instance of the bridge bearing element</param>
      public BBearingCivil3D(BBearing bearing)
        : base(bearing)
      { }

      #endregion

      #region Methods

      /// <summary>Creates a new Civil3D object</summary>
      /// <returns> Returns always true</returns>
      public override bool Create()
      {
        var factory = Extension.ExtensionCivil.Factory;
        // The dimensions are read by the same names given to the parameters. The location and
        // azimuth come from the element.
        var Bearing = factory.CreateBearingBasic(Element.GetCreateInterfaceValue("Bearings_BearingWidth"),
          Element.GetCreateInterfaceValue("Bearings_BearingHeight"),
          Element.GetCreateInterfaceValue("Bearings_BearingDepth"),
          ExtensionCivil.AsVector3d(Element.Location),
          Element.Azimuth);

        // The colour is set and the entity is added to the bridge only when the factory returned a
        // bearing. Create returns true either way.
        if (Bearing != null)
        {
          Bearing.Color = BDefaultValue.Extension.Civil3D.Colors.Bearing.AsCivil();
          factory.CivilBridgeEntity.Add(Bearing);
        }

        return true;
      }

      /// <summary>Updates an existing Civil3D object</summary>
      /// <returns> Returns the result of the base update</returns>
      public override bool Update()
      {
        return base.Update();
      }

      #endregion
    }

    #endregion

    #region Revit
    protected class BBearingRevit : BElementRevit<BBearing>
    {
      #region Fields

      /// <summary>
      /// The Bearing default path is held per instance and assigned to both default family paths
      /// when they are updated.
      /// </summary>
      private BDefaultPathRevit _defaultBearingsPath = BDefaultPathsRevit.Bearing;

      #endregion

      #region Constructors

      /// <summary>Initializes a new instance of the <see cref="BBearingRevit"/> class</summary>
      /// <param name="bearing">Instance of the bridge bearing element</param>
      public BBearingRevit(BBearing bearing)
        : base(bearing)
      { }

      #endregion

      #region Methods

      protected override void UpdateDefaultFamilyPaths()
      {
        DefaultBothCore = _defaultBearingsPath;
      }
      #endregion
    }

    #endregion

    #endregion

    #endregion


  }
}
