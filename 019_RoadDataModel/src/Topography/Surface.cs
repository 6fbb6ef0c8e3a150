using System;
using RoadDataModel.Common;

namespace RoadDataModel.Topography
{
  /// <summary>
  /// A terrain surface made of points and faces. The public corner fields are only set by
  /// FindEdgePoints or by callers.
  /// </summary>
  [Serializable]
  public class Surface
  {
    #region public vars
    public SpaceXYZ LeftBottomPoint;
    public SpaceXYZ RightTopPoint;
    #endregion

    #region private vars
    private PointsCollection m_Points;
    private FacesCollection m_Faces;
    private string m_Name;
    private double m_ElevationMax;
    private double m_ElevationMin;
    private double m_Area2D;
    private double m_Area3D;
    private SurfaceTypeEnum m_SurfaceType;
    private string m_ObjectGuid;
    #endregion 

    #region constructors
    public Surface()
    {
      Points = new PointsCollection();
      Faces = new FacesCollection();
    }
    #endregion

    #region properties
    public PointsCollection Points
    {
      get { return m_Points; }
      set { m_Points = value; }
    }
    public FacesCollection Faces
    {
      get { return m_Faces; }
      set { m_Faces = value; }
    }
    public string Name
    {
      get { return m_Name; }
      set { m_Name = value; }
    }
    public double ElevationMax
    {
      get { return m_ElevationMax; }
      set { m_ElevationMax = value; }
    }
    public double ElevationMin
    {
      get { return m_ElevationMin; }
      set { m_ElevationMin = value; }
    }
    public double Area2D
    {
      get { return m_Area2D; }
      set { m_Area2D = value; }
    }
    public double Area3D
    {
      get { return m_Area3D; }
      set { m_Area3D = value; }
    }
    public SurfaceTypeEnum SurfaceType
    {
      get { return m_SurfaceType; }
      set { m_SurfaceType = value; }
    }
    public enum SurfaceTypeEnum
    {
      TIN,
      grid,
      undefinied
    }
    public string ObjectGuid
    {
      get { return m_ObjectGuid; }
      set { m_ObjectGuid = value; }
    }
    /// <summary>
    /// gets the coordinates of the center of the surface
    /// </summary>
    public SpaceXYZ CenterPoint
    {
      get
      {
        SpaceXYZ center = new SpaceXYZ();
        // Midpoint of the two corners. For example, corners (10,20) and (30,40) give (20,30).
        // FindEdgePoints sets both corner Z values to 0, so Z is then 0.
        center.X = (RightTopPoint.X + LeftBottomPoint.X) / 2.0;
        center.Y = (RightTopPoint.Y + LeftBottomPoint.Y) / 2.0;
        center.Z = (RightTopPoint.Z + LeftBottomPoint.Z) / 2.0;
        return center;
      }
    }

    #endregion

    #region methods
    /// <summary>
    /// find the left-bottom and right-top corners of the map
    /// each bounding coordinate is rounded for the earth grid to start and end at a whole number
    /// where left-bottom is rounded down and right-top is rounded up
    /// this way areal patterns are not clipped at the surface edges - e.g. clipped forests
    /// </summary>
    public void FindEdgePoints()
    {
      //Xmin, Ymin initial values
      double? minX = null, minY = null, maxX = null, maxY = null;
      //loop through the points and find the left-bottom and right-top corners
      foreach (TopographyPoint point in this.Points)
      {
        //set initial values
        if (minX == null)
        {
          // The first point seeds all four bounds, so later comparisons never meet null.
          minX = point.X;
          minY = point.Y;
          maxX = point.X;
          maxY = point.Y;
        }
        //check for maximum values
        if (point.X > maxX && maxX != null)
        {
          // A lifted comparison against null is false, so bounds only change once they are seeded.
          maxX = point.X;
        }
        if (point.Y > maxY && maxY != null)
        {
          maxY = point.Y;
        }
        //check for minimum values
        if (point.X < minX && minX != null)
        {
          minX = point.X;
        }
        if (point.Y < minY && minY != null)
        {
          minY = point.Y;
        }
      }
      if (minX != null && minY != null && maxX != null && maxY != null)
      {
        // Rounds outward to whole numbers. For example, minX 12.3 becomes 12 and maxX 45.1 becomes
        // 46.
        LeftBottomPoint = new SpaceXYZ(Math.Floor((double)minX), Math.Floor((double)minY), 0);
        RightTopPoint = new SpaceXYZ(Math.Ceiling((double)maxX), Math.Ceiling((double)maxY), 0);
      }
      else
      {
        // With no points, the corners span the full double range, and CenterPoint then gives 0 for
        // X and Y.
        LeftBottomPoint = new SpaceXYZ(double.MinValue, double.MinValue, 0);
        RightTopPoint = new SpaceXYZ(double.MaxValue, double.MaxValue, 0);        
      }
    }
    #endregion
    
  }
}
