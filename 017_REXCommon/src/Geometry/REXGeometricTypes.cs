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
    C4_SECTION,
    I_METAL = I_SECTION,   // 003: a steel I column, as the section analysis finds it
    HSS_METAL = RECTANGLE, // 003: a steel hollow (box) column: the analysis finds its outline, a rectangle
    I_MK = C4_SECTION + 1, // 003: a steel I section taken as a rectangle
    // Shapes the section analysis does not name itself (010's column and the analysis program's
    // column sections); each is a kind of its own.
    Polygon,
    RectangleRounding,
    CapePartialy,
    AngleSectionTurned,
    SquareSection,
    HexagonSection,
    CircularHollow,
    CircularSlotted,
    RectangularHollow,
    X_SHAPE,
    Bella,
    BellaVertical,
    CENTRAL_PIPE,
    EXTERN,
    T_invert,                     // 016: an inverted T, as the exchange's section analysis names it
    // The callers' other spellings of the same shapes.
    Undefined = NULL,
    NeedSelect = NULL,
    Contour = OTHER,             // a general contour: what the analysis reports for no named shape
    Rectangle = RECTANGLE,
    Rectangular = RECTANGLE,
    RECTANGULAR = RECTANGLE,
    sectionRectangle = RECTANGLE,
    RectangularSectionType = RECTANGLE,
    REX_COL_RECT = RECTANGLE,
    eREX_ST_Rectangular = RECTANGLE,
    Circle = CIRCLE,
    СirСle = CIRCLE,             // 010 spells it with two Cyrillic capitals
    CIRCULAR = CIRCLE,
    Circular = CIRCLE,
    CircularMassive = CIRCLE,
    RoundD = CIRCLE,
    REXST_Circle = CIRCLE,
    REX_COL_CIRCULAR = CIRCLE,
    eREX_ST_Round = CIRCLE,
    RawBarCircle = CIRCLE,
    RectangularCylinder = CIRCLE, // 010's Revit stirrups: a round column, whose stirrup is a circle
    RingSection = CircularHollow,
    eREX_ST_RectangularHole = RectangularHollow,
    Polygonal = RECTANGLE,       // 010's column builder: its outline-walking case, taken for the rectangular column (type 2)
    AngleSection = L_SECTION,
    LSection = L_SECTION,
    LShape = L_SECTION,
    ShapeL = L_SECTION,
    SectionL = L_SECTION,
    LSectionType = L_SECTION,
    ConcreteL = L_SECTION,
    REX_COL_L = L_SECTION,
    TSection = T_SECTION,
    ShapeT = T_SECTION,
    SectionT = T_SECTION,
    TSectionType = T_SECTION,
    SECTION_T = T_SECTION,
    REX_COL_T = T_SECTION,
    FLANGE = T_SECTION,           // a flanged (T) column section: eight corners
    ISection = I_SECTION,
    IShape = I_SECTION,
    IShaped = I_SECTION,
    SECTION_I = I_SECTION,
    ConcreteI = I_SECTION,
    CShaped = C_SECTION,
    ConcreteU = C_SECTION,
    ShapeLL = X_SHAPE,            // the analysis program's cross-shaped column section
    TRAPEZOIDAL = TRAPEZIUM,
    rectangular = RECTANGLE,      // 016's spellings
    round = CIRCLE,
    L = L_SECTION,
    I = I_SECTION,
    T = T_SECTION,
    C = C_SECTION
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
