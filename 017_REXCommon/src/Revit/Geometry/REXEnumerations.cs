namespace REX.Common.Revit.Geometry
{
  public enum REXFaceType
  {
    NONE=0,
    LEFT_1,
    LEFT_2,
    RIGHT_1,
    RIGHT_2,
    FRONT_1,
    FRONT_2,
    FRONT_3,
    BACK_1,
    BACK_2,
    BOTTOM, 
    TOP,
    // 010's mounting parts name the faces of a rectangle, an L and a T by how they turn; each
    // name stands for the face the section analysis gives at that place (REXElement.GetFaceType).
    FaceCounterClockwisePlus90 = LEFT_1,
    FaceCounterClockwisePlus45 = LEFT_2,
    FaceDown = RIGHT_1,
    FaceLeftDown = RIGHT_2,
    FaceCounterClockwiseMinus90 = FRONT_1,
    FaceFront = FRONT_2,
    FaceCounterClockwiseMinus45 = FRONT_3,
    FaceLeftUp = BACK_1,
    FaceRightUp = BACK_2,
    FaceUp = BOTTOM,
    FaceRightDown = TOP
  }

  public enum REXSectionTypeCut
  {
    NULL,
    BASE,
    TOP,
    ALONG,
    WIDTH,
    // 014's four distinct kinds of cut (it stores them as an index).
    Horizontal,
    Vertical,
    Inclined,
    Both,
    // The callers' other spellings of the four cuts.
    Base = BASE,
    sBot = BASE,       // 014: a footing's and a column's bottom section
    cutA = BASE,       // 014: a column's cross section
    Top = TOP,
    sTop = TOP,
    Long = ALONG,
    sFrame = ALONG,    // 014: a footing's vertical cut along it
    cutC = ALONG,
    Width = WIDTH,
    sColumn = WIDTH,   // 014: a footing's vertical cut across it
    cutD = WIDTH,
    // 022: a beam's cross section (its face at the start), the only cut the analysis makes of a
    // beam; XY is the same outline, which 022 turns into its own XY plane.
    xc = BASE,
    sectA = BASE,
    MatrixSurf = BASE,
    REXSectionCutRebarFace = BASE,
    AShapeOfIBeam = BASE,
    XY = BASE
  }

  public enum REXElementType
  {
    NULL,
    OTHER,
    BEAM,
    COLUMN,
    FOUNDATION,
    WALL,
    OPENING,
    FLOOR,
    BRACE,
    BAR,
    None = NULL,
    Beam = BEAM,
    Column = COLUMN,
    Floor = FLOOR,
    Slab = FLOOR,
    WallBase = WALL,
    Section = BEAM,    // 010: a framing member with a cross section (a beam host)
    Solid = OTHER,     // 010: a solid of no structural category
    Brace = BRACE,
    Bar = BAR
  }

  public enum REXCurveType
  {
    NULL,
    IS_LINE,
    IS_ARC,
    IS_OTHER,
    Empty = NULL,
    Line = IS_LINE,
    Arc = IS_ARC,
    ctArc = IS_ARC,
    Surface = IS_OTHER  // floors and openings: no line or arc axis
  };

  /// <summary>
  /// OPENING is fixed at 4; HOLE, WINDOW and DOOR take 0 to 2, leaving 3 unused.
  /// </summary>
  public enum REXOpeningAdvancedType
  {
    HOLE=0,
    WINDOW,
    DOOR,
    OPENING=4
  }

  public enum REXShapeAdvancedOrientationType
  {
    CLOCKWISE,
    ANTICLOCKWISE
  }

  /// <summary>
  /// The values 1 and -1 are signs, so a value can be used as a direction factor.
  /// </summary>
  public enum REXWallAdvancedAlignment
  {
    FRONT=1,
    BACK=-1
  }
}
