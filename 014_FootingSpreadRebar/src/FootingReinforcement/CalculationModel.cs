using System;

namespace FootingReinforcement
{
    /// <summary>
    /// One bar definition of the footing's bar catalogue: size, bend diameters, material, the bar
    /// type and the two hooks (host types, or hook segments for the detailing host). A value type:
    /// the catalogue is an array that grows by copying.
    /// </summary>
    internal struct GeometrySegment
    {
        public string Name;
        public string Material;
        public double Diameter;
        public double BendDiameter;
        public double HookBendDiameter;
        public object BarType;
        public object Shape;
        public object FirstHook;
        public object SecondHook;
        public int FirstHookAngle;
        public int SecondHookAngle;
        public string FirstHookName;
        public string SecondHookName;

        public object StartHookType { get { return FirstHook; } set { FirstHook = value; } }
        public object EndHookType { get { return SecondHook; } set { SecondHook = value; } }
        public object StartHook { get { return FirstHook; } set { FirstHook = value; } }
        public object EndHook { get { return SecondHook; } set { SecondHook = value; } }
    }

    /// <summary>
    /// The bar catalogue the bars of one footing refer to by index (BarIndex/SegmentIndex). A value
    /// type, like the other calculation inputs and results: they are filled through ref parameters.
    /// </summary>
    internal struct PointGeometryData
    {
        public GeometrySegment[] Segments;

        public GeometrySegment[] Items { get { return Segments; } }
        public GeometrySegment[] Bars { get { return Segments; } }
    }

    /// <summary>
    /// The footing's outline as the section filling reads it; it carries no values of its own
    /// (the sections go into the generation context).
    /// </summary>
    internal class FootingOutline
    {
    }

    /// <summary>
    /// Turns hook angles given in radians into whole degrees.
    /// </summary>
    internal static class PointConverter
    {
        public static int ToDegrees(double radians)
        {
            return (int)Math.Round(radians * 180.0 / Math.PI);
        }
    }

    /// <summary>
    /// The footing and column as the calculation takes them: kinds, sizes, sections and outlines
    /// (x y z triples), base point and the generation switches.
    /// The handlers and the drawing builders name one value in several ways (the BIM handler's
    /// sections, the detailing handler's outlines, the builders' points): each such name stands for
    /// the one value.
    /// </summary>
    internal struct GenerationContext
    {
        public int ElementIndex;
        public FootingKind FootingType;
        public FootingKind Footing { get { return FootingType; } set { FootingType = value; } }
        public FootingKind Kind { get { return FootingType; } set { FootingType = value; } }
        public ColumnKind ColumnType;
        public ColumnKind Column { get { return ColumnType; } set { ColumnType = value; } }
        /// <summary>Height of the footing's straight part: the slab under a stepped or tapered top.</summary>
        public double AdditionalHeight;
        public double TopThickness { get { return AdditionalHeight; } set { AdditionalHeight = value; } }
        public double BottomLevel;
        public double ColumnHeight;
        public double ColumnHalfWidth;
        public double ColumnRadius;
        public double Radius { get { return ColumnRadius; } set { ColumnRadius = value; } }
        public double ColumnSize { get { return ColumnRadius; } set { ColumnRadius = value; } }
        public double DimensionOffset;
        public bool BottomOrientation;
        public bool TopOrientation;
        public bool ColumnOrientation;
        public double[] BottomSection;
        public double[] TopSection;
        public double[] ColumnSection;
        public double[] BottomOutline { get { return BottomSection; } set { BottomSection = value; } }
        public double[] TopOutline { get { return TopSection; } set { TopSection = value; } }
        public double[] ColumnOutline { get { return ColumnSection; } set { ColumnSection = value; } }
        public double[] BasePoints { get { return BottomSection; } set { BottomSection = value; } }
        public double[] TopPoints { get { return TopSection; } set { TopSection = value; } }
        public double[] ColumnPoints { get { return ColumnSection; } set { ColumnSection = value; } }
        public bool HasBottomOutline;
        public bool HasTopOutline;
        public bool HasColumnOutline;
        public double[] BasePoint;
        public bool DrawSteelColumn;
        public string SteelSection;
        /// <summary>Only the formwork (the concrete bodies) is drawn, no bars.</summary>
        public bool IsFormwork;
        public bool FormworkOnly { get { return IsFormwork; } set { IsFormwork = value; } }
        public bool OnlyGeometry { get { return IsFormwork; } set { IsFormwork = value; } }
    }

    /// <summary>
    /// The bottom and top bar layers: covers, edges, spacing, bar lengths and the bar definitions
    /// (indexes into the catalogue, ids of the created bars).
    /// </summary>
    internal struct BarParameters
    {
        public bool BottomEnabled;
        public bool IsTrapezoid;
        public int FirstIndex;
        public int SecondIndex;

        public int BottomBarId;
        public int BottomSecondaryBarId;
        public int BottomBarIndex;
        public int BottomSecondaryIndex;
        public int BottomLayerCount;
        public int BottomDirection;
        public double BottomCover;
        public double BottomEdgeX;
        public double BottomEdgeY;
        public double BottomLength;
        public double BottomSpacing;

        public int TopBarId;
        public int TopSecondaryBarId;
        public int TopBarIndex;
        public int TopSecondaryIndex;
        public int TopLayerCount;
        public int TopDirection;
        public double TopCover;
        public double TopEdgeX;
        public double TopEdgeY;
        public double TopLength;
        public double TopSpacing;
    }

    /// <summary>
    /// The dowels: their shape, number, spacing count, cover limit and length limits.
    /// </summary>
    internal struct DowelParameters
    {
        /// <summary>The dowels are laid (the page's standard dowels): the BIM handler sets it as IsEnabled, the detailing handler as IsStandard.</summary>
        public bool IsEnabled;
        public bool IsStandard { get { return IsEnabled; } set { IsEnabled = value; } }
        public ShapeKind Shape;
        public int BarId;
        public int BarIndex;
        public int BarCount;
        public int CountValue;
        public int SpacingCount;
        public double CoverLimit;
        public double MinLength;
        public double MaxLength;
    }

    /// <summary>
    /// What the reinforcement calculation gives: the bars of each kind (geometries or records),
    /// with their distributions, directions and counts. The detailing handler and the bar placement
    /// name the distributions and directions of the main bars and of the stirrup in their own way:
    /// those names stand for the same values.
    /// </summary>
    internal struct CalculationResult
    {
        public BarGeometry[] MainBars;
        public CurveSegment[][] MainBarDistributions;
        public double[][] MainBarDirections;
        public double[] MainBarSpacings;
        public int MainBarCount;
        public int BarCount;
        public int RebarBarCount;

        public BarGeometry[] SecondaryBars;
        public BarGeometry[] PedestalBars;
        /// <summary>The main bars' distributions, one a bar, as the rebar-set export names them (it lists them in LinkHooks).</summary>
        public CurveSegment[][] PedestalDistributions { get { return MainBarDistributions; } set { MainBarDistributions = value; } }
        public BarGeometry[] Anchors;
        public int AnchorCount;

        public BarGeometry[] Dowels;
        public BarGeometry[] DowelBars;
        public double[] DowelLine;
        public double DowelSpacing;
        public int DowelNumber;
        public int DowelCount;

        public HookParametersRecord Stirrup;
        public HookParametersRecord StirrupData;
        public HookParametersRecord BarSource;
        public CurveSegment[] StirrupDistribution;
        public CurveSegment[][] StirrupDistributions;
        public double[] StirrupDirection;
        public int StirrupCount;

        public CurveSegment[] ColumnOutline { get { return StirrupDistribution; } set { StirrupDistribution = value; } }
        /// <summary>The stirrup's distribution, as the rebar-set export names it (it lists it in HookItems, beside the stirrups).</summary>
        public CurveSegment[] MainDistribution { get { return StirrupDistribution; } set { StirrupDistribution = value; } }
        public CurveSegment[][] ColumnCurves;
        public CurveSegment[][] ExtraCurves { get { return MainBarDistributions; } set { MainBarDistributions = value; } }
        public CurveSegment[][] FirstCurves;
        public CurveSegment[][] SecondCurves;
        public CurveSegment[] SingleCurve;

        public double[][] Directions;
        public double[][] LowerBarOffsets { get { return MainBarDirections; } set { MainBarDirections = value; } }
        public double[] UpperBarOffsets { get { return StirrupDirection; } set { StirrupDirection = value; } }
        public double[] LayoutOffsets;
    }
}
