using REX.Common.Math;

namespace REX.Common.Geometry
{
  public enum REXAnalizeType
  {
    ONLY_LINE=0,
    WITH_PROBABLE_ARC
  }

  // The callers spell the members in several ways; every spelling is kept, with equal values.
  public enum ESolidType
  {
    extrusion=0,
    sweep,
    blend,
    compound,
    Extrusion = extrusion,
    Sweep = sweep,
    Blend = blend,
    CompoundSolid = compound
  }

  public enum ESweepElem
  {
    profile=0,
    path,
    Profile = profile,
    Path = path
  }

  public enum ESectionPosition
  {
    start=0,
    end,
    Start = start,
    FirstSection = start,
    End = end,
    SecondSection = end
  };

  public enum EContElemType
  {
    contour=0,
    line,
    circle,
    arc,
    Line = line,
    LINE = line,
    Circle = circle,
    Arc = arc,
    ARC = arc
  }

  /// <summary>
  /// NULL is 0, then numbering restarts at 2, so RECTANGLE is 2 and later members are 3 upward;
  /// nothing has value 1.
  /// </summary>
  public enum REXSectionType
  {
    NULL,
    RECTANGLE=2,
    L_SECTION,
    T_SECTION,
    I_SECTION,
    TRAPEZIUM,
    CIRCLE,
    C_SECTION,
    TT_SECTION,
    OTHER,
    Z_SECTION,
    NP_SECTION,
    C2_SECTION,
    C4_SECTION
  } 
}

namespace REX.Common.Math
{
  /// <summary>
  /// The first three values describe how two shapes relate; the last two report how an operation
  /// ended.
  /// </summary>
  internal enum EGeomResult
  {
    Shape1inShape2=0,
    Shape2inShape1,
    SeparateShapes,
    InfiniteLoop,
    Ok
  }

  internal enum EGeomOperation
  {
    add=0,
    substract,
    product
  }
 
}
