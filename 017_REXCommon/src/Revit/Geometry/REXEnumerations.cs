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
    TOP
  }

  public enum REXSectionTypeCut
  {
    NULL,
    BASE,
    TOP,
    ALONG,
    WIDTH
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
    None = NULL,
    Beam = BEAM,
    Column = COLUMN,
    Floor = FLOOR
  }

  public enum REXCurveType
  {
    NULL,
    IS_LINE,
    IS_ARC,
    IS_OTHER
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
