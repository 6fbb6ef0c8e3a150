/*
 * Models a roadway deck of constant or variable height as a mass element spanning the bridge's
 * first two abutments, exposing its dimensions as lazily created parameters. The plan outline is
 * built from the cross sections, widening each one's left and right distances by the alignment
 * offsets; the same polygon feeds GetCurvesHorizontal and 2D drawing. Height queries start from
 * the height parameter and, for variable-height roadways, are adjusted by the road cross section's
 * bottom height. A nested Civil3D builder creates one roadway section per cross section, builds a
 * solid from them, disposes the sections and adds the colored solid to the bridge entities.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;
using Vector3d = Autodesk.AutoCAD.Geometry.Vector3d;

namespace REX.Bridges.Common.Bridge
{
  /// <summary>
  /// Represent a BMassRoadway element
  /// </summary>
  /// <remarks>
  /// <#      
  /// Gibt ein BMassRoadway Elemente wieder
  /// #>
  /// </remarks>
  [Serializable]
  public class BMassRoadway : BMassElement, IBCreatableElement
  {
    /// <summary>
    /// Each field stays null until its matching Core getter first runs, which creates and
    /// configures the parameter.
    /// </summary>
    private BParameter<IBLength> _endOffsetParameter;
    private BParameter<IBLength> _leftAlignmentOffsetParameter;
    private BParameter<IBLength> _rightAlignmentOffsetParameter;
    private BParameter<IBLength> _heightParameter;
    private BParameter<IBAngle> _leftAngleParameter;
    private BParameter<IBAngle> _rightAngleParameter;
    private BParameter<IBLength> _leftWidthParameter;
    private BParameter<IBLength> _rightWidthParameter;

    /// <summary>
    /// Initializes a new instance of the <see cref="BMassRoadway"/> class.
    /// </summary>
    /// <param name="bridge">The bridge.</param>
    public BMassRoadway(BBridge bridge)
      : base(bridge)
    {
    }

    #region Serialization
    protected BMassRoadway(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {

    }
    #endregion

    #region BElement

    protected override void OnCreating()
    {
      base.OnCreating();

      // Categories are preset first, then the visible types are derived from the constant-height
      // type.
      Preset(BElementCategory.BElement.Type.Roadway, BElementCategory.Roadway.Type.ConstantHeight);

      // Visibility of the parameters
      // Sichtbarkeit der Parameter
      PresetVisibleTypes(BElementCategory.Roadway.Type.ConstantHeight.ElementCategoryType); 
	    // Parameter die beim Erstellungsdialog sichtbar sind. [Sobald sich die Kategorien aendern, muss auch die Funktion neu aufgerufen werden]

      EndOffsetParameter.Value = 1.25;
    }

    protected override BElementSide GetSideCore()
    {
      return BElementSide.Center;
    }

    /// <summary>
    /// Gets the parameters.
    /// </summary>
    /// <returns></returns>
    /// <remarks>
    /// <#      
    /// Ruft die Parameter ab
    /// #>
    /// </remarks>
    public override IEnumerable<IBParameter> GetParameters()
    {
      // Base parameters come first, then height, alignment offsets, left pair, right pair and end
      // offset. Each yield goes through a Core getter, so enumerating creates any parameter not
      // yet built.
      foreach (IBParameter parameter in base.GetParameters())
      {
        yield return parameter;
      }

      yield return HeightParameterCore;
      
      yield return LeftAlignmentOffsetParameterCore;
      yield return RightAlignmentOffsetParameterCore;

      yield return LeftAngleParameterCore;
      yield return LeftWidthParameterCore;

      yield return RightAngleParameterCore;
      yield return RightWidthParameterCore;

      yield return EndOffsetParameterCore;
    }

    /// <summary>
    /// Gets the index.
    /// </summary>
    /// <value>
    /// The index.
    /// </value>
    /// <remarks>
    /// <#      
    /// Ruft den Index ab
    /// #>
    /// </remarks>
    public override int Index
    {
      get
      {
        // Requires the bridge to implement IBridgeWithRoadways; the index is this roadway's
        // position in its Roadways list.
        var bridge = Bridge as IBridgeWithRoadways;
        int index = bridge.Roadways.IndexOf(this);

        return index;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [enable b element with first mechanism].
    /// </summary>
    /// <value>
    /// <c>true</c> if [enable b element with first mechanism]; otherwise, <c>false</c>.
    /// </value>
    public override bool EnableBElementWithFirstMechanism
    {
      get
      {
        return false;
      }
    }

    #endregion

    #region Roadway

    /// <summary>
    /// Example for a variable-height roadway: height 0.07 and HeightBottom -0.05 gives 0.07 -
    /// (-0.05) = 0.12. A non-negative HeightBottom, or a constant-height roadway, leaves the plain
    /// height.
    /// </summary>
    public virtual double GetHeightMin(double station)
    {
      double height = GetHeight(station);

      if (Categories.Contains(BElementCategory.Roadway.Type.VariableHeight))
      {
        var crossSection = Bridge.RoadWrapper.GetCrossSection(station, 0);
        if (crossSection.HeightBottom < 0)
        {
          height -= crossSection.HeightBottom;
        }
      }

      return height;
    }

    /// <summary>
    /// Example for a variable-height roadway: height 0.07 and a bottom height of 0.03 between the
    /// two alignment offsets gives 0.10. Zero or negative bottom heights are ignored.
    /// </summary>
    public virtual double GetHeightMax(double station)
    {
      double height = GetHeight(station);

      if (Categories.Contains(BElementCategory.Roadway.Type.VariableHeight))
      {
        var crossSection = Bridge.RoadWrapper.GetCrossSection(station, 0);
        double heightBottom = crossSection.GetHeightBottom(LeftAlignmentOffset, RightAlignmentOffset);

        if (heightBottom > 0)
        {
          height += heightBottom;
        }
      }

      return height;
    }

    /// <summary>
    /// The station is not used. The value comes from HeightParameter, which is the Empty
    /// placeholder unless the height parameter is in Parameters.
    /// </summary>
    public virtual double GetHeight(double station)
    {
      double height = HeightParameter.Value;

      return height;
    }

    public virtual double get_Height(double station)
    {
      // IronPython friendly
      return GetHeight(station);
    }

    #endregion

    #region Revit

    protected override IBElementRevit NewRevit()
    {
      IBElementRevit revit = new BMassRoadwayRevit(this);

      return revit;
    }

    #endregion

    #region BParameter

    /// <summary>
    /// Gets the end offset parameter.
    /// </summary>
    /// <value>
    /// The end offset parameter.
    /// </value>
    protected BParameter<IBLength> EndOffsetParameterCore
    {
      get
      {
        if (_endOffsetParameter == null)
        {
          _endOffsetParameter = new BParameter<IBLength>(this, "RoadwayEndOffset", BParameterSymbol.EndOffset, "Dimensions");
          _endOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_endOffsetParameter));

          // Keeps the back and front end offsets equal to the parameter on every change. It reads
          // through EndOffsetParameter, not the Core property.
          _endOffsetParameter.ValueChanged += delegate
                                              {
                                                BackEndOffset = EndOffsetParameter.Value;
                                                FrontEndOffset = EndOffsetParameter.Value;
                                              };
        }

        return _endOffsetParameter;
      }
    }

    protected BParameter<IBLength> EndOffsetParameter
    {
      get
      {
        // Like the other non-Core accessors, this returns a placeholder instead of the real
        // parameter when it is not among Parameters.
        if (!Parameters.Contains(EndOffsetParameterCore))
        {
          return BParameter<IBLength>.Empty;
        }

        return EndOffsetParameterCore;
      }
    }

    /// <summary>
    /// Gets the left alignment offset parameter.
    /// </summary>
    /// <value>
    /// The left alignment offset parameter.
    /// </value>
    protected BParameter<IBLength> LeftAlignmentOffsetParameterCore
    {
      get
      {
        if (_leftAlignmentOffsetParameter == null)
        {
          _leftAlignmentOffsetParameter = new BParameter<IBLength>(this, "LeftAlignmentOffset", BParameterSymbol.LeftAlignmentOffset, "Dimensions");
        }

        return _leftAlignmentOffsetParameter;
      }
    }

    protected BParameter<IBLength> LeftAlignmentOffsetParameter
    {
      get
      {
        if (!Parameters.Contains(LeftAlignmentOffsetParameterCore))
        {
          return BParameter<IBLength>.Empty;
        }

        return LeftAlignmentOffsetParameterCore;
      }
    }

    /// <summary>
    /// Gets the right alignment offset parameter.
    /// </summary>
    /// <value>
    /// The right alignment offset parameter.
    /// </value>
    protected BParameter<IBLength> RightAlignmentOffsetParameterCore
    {
      get
      {
        if (_rightAlignmentOffsetParameter == null)
        {
          _rightAlignmentOffsetParameter = new BParameter<IBLength>(this, "RightAlignmentOffset", BParameterSymbol.RightAlignmentOffset, "Dimensions");
        }

        return _rightAlignmentOffsetParameter;
      }
    }

    protected BParameter<IBLength> RightAlignmentOffsetParameter
    {
      get
      {
        if (!Parameters.Contains(RightAlignmentOffsetParameterCore))
        {
          return BParameter<IBLength>.Empty;
        }

        return RightAlignmentOffsetParameterCore;
      }
    }

    /// <summary>
    /// Gets the height parameter.
    /// </summary>
    /// <value>
    /// The height  parameter.
    /// </value>
    protected virtual BParameter<IBLength> HeightParameterCore
    {
      get
      {
        if (_heightParameter == null)
        {
          // Stored under the name "Depth" with the height symbol. It defaults to 0.07 and must
          // stay positive and within the maximum length.
          _heightParameter = new BParameter<IBLength>(this, "Depth", BParameterSymbol.Height, "Dimensions");
          _heightParameter.CrossSection = true;
          _heightParameter.RevitXml = true;
          _heightParameter.Value = 0.07;

          _heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_heightParameter));
          _heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_heightParameter));
        }

        return _heightParameter;
      }
    }

    protected BParameter<IBLength> HeightParameter
    {
      get
      {
        if (!Parameters.Contains(HeightParameterCore))
        {
          return BParameter<IBLength>.Empty;
        }

        return HeightParameterCore;
      }
    }

    /// <summary>
    /// Gets the angle left parameter.
    /// </summary>
    /// <value>
    /// The angle left parameter.
    /// </value>
    protected BParameter<IBAngle> LeftAngleParameterCore
    {
      get
      {
        if (_leftAngleParameter == null)
        {
          // The angle and width parameters are created hidden and are marked as cross-section and
          // Revit XML values, like the height.
          _leftAngleParameter = new BParameter<IBAngle>(this, "LeftAngle", BParameterSymbol.LeftAngle, "Dimensions");
          _leftAngleParameter.CrossSection = true;
          _leftAngleParameter.RevitXml = true;
          _leftAngleParameter.Visible = false;
        }

        return _leftAngleParameter;
      }
    }

    /// <summary>
    /// Gets the angle right parameter.
    /// </summary>
    /// <value>
    /// The angle right parameter.
    /// </value>
    protected BParameter<IBAngle> RightAngleParameterCore
    {
      get
      {
        if (_rightAngleParameter == null)
        {
          _rightAngleParameter = new BParameter<IBAngle>(this, "RightAngle", BParameterSymbol.RightAngle, "Dimensions");
          _rightAngleParameter.CrossSection = true;
          _rightAngleParameter.RevitXml = true;
          _rightAngleParameter.Visible = false;
        }

        return _rightAngleParameter;
      }
    }

    /// <summary>
    /// Gets the width left parameter.
    /// </summary>
    /// <value>
    /// The width left parameter.
    /// </value>
    protected BParameter<IBLength> LeftWidthParameterCore
    {
      get
      {
        if (_leftWidthParameter == null)
        {
          _leftWidthParameter = new BParameter<IBLength>(this, "LeftWidth", BParameterSymbol.LeftWidth, "Dimensions");
          _leftWidthParameter.CrossSection = true;
          _leftWidthParameter.RevitXml = true;
          _leftWidthParameter.Visible = false;
        }

        return _leftWidthParameter;
      }
    }

    /// <summary>
    /// Gets the width right parameter.
    /// </summary>
    /// <value>
    /// The width right parameter.
    /// </value>
    protected BParameter<IBLength> RightWidthParameterCore
    {
      get
      {
        if (_rightWidthParameter == null)
        {
          _rightWidthParameter = new BParameter<IBLength>(this, "RightWidth", BParameterSymbol.RightWidth, "Dimensions");
          _rightWidthParameter.CrossSection = true;
          _rightWidthParameter.RevitXml = true;
          _rightWidthParameter.Visible = false;
        }

        return _rightWidthParameter;
      }
    }

    #endregion

    public double LeftAlignmentOffset
    {
      get
      {
        // Reads the Core parameter directly, so the value is available even when the parameter is
        // not in Parameters.
        return LeftAlignmentOffsetParameterCore.Value;
      }
      set
      {
        LeftAlignmentOffsetParameterCore.Value = value;
      }
    }

    public double RightAlignmentOffset
    {
      get
      {
        return RightAlignmentOffsetParameterCore.Value;
      }
      set
      {
        RightAlignmentOffsetParameterCore.Value = value;
      }
    }

    public override bool IsOnStation(double station, double skewAngle)
    {
      // Roadway is always on station
      // Horizontaler Strassenverlauf ist immer an der Station
      return true;
    }

    #region IBDrawable

    public override string Name
    {
      get
      {
        string name = global::REX.Bridges.Common.Resources.Strings.Bridge.ElementName_Roadway;

        return name;
      }
    }

    public override bool Drawable
    {
      get
      {
        // Always reports drawable; assignments are still passed on to the base.
        return true;
      }
      set
      {
        base.Drawable = value;
      }
    }

    /// <summary>
    /// Builds a closed outline: the left edge forward, across at the last section, the right edge
    /// backward, and across at the first section. With 3 cross sections this gives L0-L1, L1-L2,
    /// L2-R2, R2-R1, R1-R0 and L0-R0, so n sections yield 2n lines. A single section yields the
    /// same L0-R0 segment twice.
    /// </summary>
    protected virtual System.Collections.Generic.IList<BCurve> GetRoadwayCurvesHorizontal()
    {
      List<BCurve> curves = new List<BCurve>();

      // One left and one right edge point per cross section, in order.
      var leftEdgePoints = new List<BXyz>();
      var rightEdgePoints = new List<BXyz>();

      foreach (BCrossSection crossSection in CrossSections)
      {
        // x
        double distanceLeft = crossSection.DistanceLeft + LeftAlignmentOffset;

        // y
        double distanceRight = crossSection.DistanceRight + RightAlignmentOffset;

        leftEdgePoints.Add(crossSection.Transform(new BXyz(0, distanceLeft, 0)));
        rightEdgePoints.Add(crossSection.Transform(new BXyz(0, -distanceRight, 0)));
      }

      {
        for (int i = 0; i < leftEdgePoints.Count - 1; i++)
        {
          curves.Add(new BLine(leftEdgePoints[i], leftEdgePoints[i + 1]));
        }

        // With no cross sections the outline is empty.
        if (leftEdgePoints.Count == 0)
        {
          return curves.AsReadOnly();
        }

        curves.Add(new BLine(leftEdgePoints[leftEdgePoints.Count - 1], rightEdgePoints[rightEdgePoints.Count - 1]));

        for (int i = rightEdgePoints.Count - 1; i > 0; i--)
        {
          curves.Add(new BLine(rightEdgePoints[i], rightEdgePoints[i - 1]));
        }

        curves.Add(new BLine(leftEdgePoints[0], rightEdgePoints[0]));

        return curves.AsReadOnly();
      }
    }

    public override System.Collections.Generic.IList<IList<BCurve>> GetCurvesHorizontal()
    {
      // Outline first
      List<IList<BCurve>> list = new List<IList<BCurve>>();

      // Adds the outline as the single loop; no cross sections give an empty list.
      IList<BCurve> curves = GetRoadwayCurvesHorizontal();
      if (curves != null && curves.Count > 0)
      {
        list.Add(curves);
      }

      return list.AsReadOnly();
    }

    protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
    {
      base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);

      // The roadway polygon is drawn after, and so over, whatever the base draws.
      DrawRoadwayCore(graphics, size, topLeft, bottomRight, brush, pen);
    }

    protected virtual void DrawRoadwayCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
    {
      IList<BCurve> curves = GetRoadwayCurvesHorizontal();

      // More than two curves means at least two cross sections, so a single-section outline is not
      // filled.
      if (curves != null && curves.Count > 2)
      {
        GraphicsPath path = curves.AsDrawable(size, topLeft, bottomRight);
        graphics.FillPath(brush, path);
        graphics.DrawPath(pen, path);
      }
    }

    #endregion

    #region BElementCivil3D

    protected override IBElementCivil3D NewCivil3D()
    {
      IBElementCivil3D civil3D = new BMassRoadwayCivil3D(this);

      return civil3D;
    }

    protected class BMassRoadwayCivil3D : BElementCivil3D<BMassRoadway>
    {
      public BMassRoadwayCivil3D(BMassRoadway element)
        : base(element)
      {
      }

      public override bool Create()
      {
        BFactoryCivil3D factory = Extension.ExtensionCivil.Factory;
        var entities = new List<Entity>();

        Entity firstEntity = null;

        // These offsets are already in interface units; the cross-section distances and the height
        // are converted to match before being combined.
        double leftOffsetCurrent = Element.GetCreateInterfaceValue("LeftAlignmentOffset");
        double rightOffsetCurrent = Element.GetCreateInterfaceValue("RightAlignmentOffset");

        foreach (BCrossSection crossSection in Element.CrossSections)
        {
          double height = Extension.UnitsBridge.AsInterfaceLength(Element.GetHeight(crossSection.Station));
          var rotations = crossSection.Rotations;

          // The Civil3D point is built from the section's rotation components, not from its
          // position; the alignment point is passed separately.
          var point3D = new Point3d(rotations.X, crossSection.Rotations.Y, crossSection.Rotations.Z);

          bool unknown = false;
          BFactoryCivil3D.DeckType deckType = BFactoryCivil3D.DeckType.None;

          // Constant height is checked first, so a roadway carrying both categories is built as
          // constant height.
          if (Element.Categories.Contains(BElementCategory.Roadway.Type.ConstantHeight))
          {
            unknown = true;
            deckType = BFactoryCivil3D.DeckType.ConstantHeight;
          }
          else if (Element.Categories.Contains(BElementCategory.Roadway.Type.VariableHeight))
          {
            unknown = true;
            deckType = BFactoryCivil3D.DeckType.InconstHeight;
          }

          if (unknown)
          {
            double offsetLeft = Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceLeft) + leftOffsetCurrent;
            double offsetRight = Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceRight) + rightOffsetCurrent;

            double slopeLeft = crossSection.SlopeLeft;
            double slopeRight = crossSection.SlopeRight;

            firstEntity = factory.CreateCrossSectionForRoadway(offsetLeft, slopeLeft, offsetRight, slopeRight, height, 0, point3D, ExtensionCivil.AsVector3d(crossSection.AlignmentPoint), deckType);
          }

          if (firstEntity != null)
          {
            entities.Add(firstEntity);
          }
        }

        {
          // The solid is built from the collected sections. The sections are disposed and the list
          // cleared afterwards, whether or not a solid came out.
          var solid = factory.SolidFromCrossSection(entities);

          // Dispose cross sections previously created

          // Remove now useless cross section   
          foreach (Entity entity in entities)
          {
            entity.Dispose();
          }
          
          entities.Clear();

          // Without a solid nothing is added, yet Create still returns true.
          if (solid != null)
          {
            // The solid takes the default roadway color before it joins the bridge entities.
            solid.Color = BDefaultValue.Extension.Civil3D.Colors.Roadway.AsCivil();

            // Add to result
            var civil = factory as BFactoryCivil3D;
            civil.CivilBridgeEntity.Add(solid);
          }

          return true;
        }
      }

      public override bool Update()
      {
        // Update adds nothing to the base behavior.
        return base.Update();
      }
    }

    #endregion
  }
}
