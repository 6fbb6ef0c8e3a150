/*
 * Serializable bundle of topography settings: surface and material ids, a trim flag, two corner
 * points, a rotation angle and an optional terrain id. Clone produces a new instance with every
 * field copied over, and the rest is plain properties.
 */
using System;
using RoadDataModel.Common;

namespace RoadDataModel.Topography
{
  [Serializable]
  public class TopographyDefinition
  {
    #region private variables
    /// <summary>
    /// Starts at -1, as does the material id below; TerrainId, being nullable, starts at null.
    /// </summary>
    private int m_TopographySurfaceId = -1;
    private bool m_TrimTopography;
    private int m_TopographyMaterialId = -1;

    private SpaceXYZ m_TopographyLeftBottomPoint;
    private SpaceXYZ m_TopographyRightTopPoint;

    /// <summary>
    /// Default is Math.PI / 2, about 1.5708, which a new instance keeps until the setter changes
    /// it.
    /// </summary>
    private double m_TopographyRotationAngle = Math.PI / 2;
    private int? m_TerrainId;
    #endregion 

    #region methods
    /// <summary>
    /// Assigns all seven fields explicitly, so the copy keeps changed values such as the rotation
    /// angle rather than the field initializer defaults of the new instance.
    /// </summary>
    public TopographyDefinition Clone()
    {
      TopographyDefinition copy = new TopographyDefinition();
      copy.m_TopographySurfaceId = m_TopographySurfaceId;
      copy.m_TrimTopography = m_TrimTopography;
      copy.m_TopographyMaterialId = m_TopographyMaterialId;

      copy.m_TopographyLeftBottomPoint = m_TopographyLeftBottomPoint;

      copy.m_TopographyRightTopPoint = m_TopographyRightTopPoint;
      copy.m_TopographyRotationAngle = m_TopographyRotationAngle;
      copy.m_TerrainId = m_TerrainId;

      return copy;
    }
    #endregion
    #region properties
    public int? TerrainId
    {
      get { return m_TerrainId; }
      set { m_TerrainId = value; }
    }
    public bool TrimTopography
		{
			get { return m_TrimTopography; }
			set { m_TrimTopography = value; }
		}
		public int TopographySurfaceId
		{
			get { return m_TopographySurfaceId; }
			set { m_TopographySurfaceId = value; }
		}
		public int TopographyMaterialId
		{
			get { return m_TopographyMaterialId; }
			set { m_TopographyMaterialId = value; }
		}
		public SpaceXYZ TopographyLeftBottomPoint
		{
			get { return m_TopographyLeftBottomPoint; }
			set { m_TopographyLeftBottomPoint = value; }
		}
		public SpaceXYZ TopographyRightTopPoint
		{
			get { return m_TopographyRightTopPoint; }
			set { m_TopographyRightTopPoint = value; }
		}
		public double TopographyRotationAngle
		{
			get { return m_TopographyRotationAngle; }
			set { m_TopographyRotationAngle = value; }
		}
    #endregion
  }
}
