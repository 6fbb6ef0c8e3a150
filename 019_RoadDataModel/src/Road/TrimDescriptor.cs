/*
 * Serializable record describing a trim on one alignment of one road, identified by road and
 * alignment ids, with optional start and end lengths and the alignment part it concerns. It holds
 * data only, with no logic: an IsHorizontal flag marks horizontal alignment trims and an Override
 * flag is carried alongside.
 */
using System;
using RoadDataModel.Common;

namespace RoadDataModel.Road
{
  
  [Serializable]
  public class TrimDescriptor
  {
    #region private vars
    private int m_RoadId;
    private int m_AlignmentId;
    /// <summary>
    /// Null means no length was supplied for that end; a value is never filled in for it here.
    /// </summary>
    private double? m_StartLength;
    private double? m_EndLength;
    private AlignmentPart m_AlignmentPart;
    private bool m_Override;
    private bool m_isHorizontal;
    #endregion

    #region class constructors
    /// <summary>
    /// Leaves IsHorizontal false and Override at its default false, so the trim counts as
    /// non-horizontal unless the six-argument constructor or a setter changes it.
    /// </summary>
    public TrimDescriptor(int roadId, int alignmentId, double? startLength, double? endLength, AlignmentPart part)
    {
      this.m_RoadId = roadId;
      this.m_AlignmentId = alignmentId;
      this.m_StartLength = startLength;
      this.m_EndLength = endLength;
      this.m_AlignmentPart = part;
      this.IsHorizontal = false;
    }

    /// <summary>
    /// Runs the five-argument constructor first, which sets IsHorizontal to false, and only then
    /// overwrites it with isHorizontal.
    /// </summary>
    public TrimDescriptor(int roadId, int alignmentId, double? startLength, double? endLength, AlignmentPart part, bool isHorizontal) : this(roadId, alignmentId, startLength, endLength, part)
    {
      this.IsHorizontal = isHorizontal;
    }

    #endregion
    
    #region properties

    /// <summary>
    /// Is it a horizontal alignment trim that should be applied
    /// </summary>
    public bool IsHorizontal
    {
      get { return this.m_isHorizontal; }
      set { this.m_isHorizontal = value; }
    }

    public int RoadId
    {
      get { return this.m_RoadId; }
      set { this.m_RoadId = value; }
    }
    
    public int AlignmentId
    {
      get { return this.m_AlignmentId; }
      set { this.m_AlignmentId = value; }
    }

    public double? StartLength
    {
      get { return this.m_StartLength; }
      set { this.m_StartLength = value; }
    }

    public double? EndLength
    {
      get { return this.m_EndLength; }
      set { this.m_EndLength = value; }
    }

    public AlignmentPart AlignmentPart
    {
      get { return m_AlignmentPart; }
      set { m_AlignmentPart = value; }
    }

    /// <summary>
    /// Neither constructor sets this, so it stays false until assigned.
    /// </summary>
    public bool Override
    {
      get { return m_Override; }
      set { m_Override = value; }
    }

    #endregion

  }
}
