using System;
using System.Collections.Generic;

namespace RoadDataModel.Topography
{
	/// <summary>
	/// A terrain triangle. The neighbour lookup in FacesCollection only works when EdgePoints holds
	/// exactly three points.
	/// </summary>
	[Serializable]
	public class Face
	{
		private int m_FaceNumber;
		private List<TopographyPoint> m_EdgePoints;
		/// <summary>
		/// The constructor leaves this null, unlike EdgePoints. GetNeighbour uses its values as
		/// indexes into the owning FacesCollection.
		/// </summary>
		private int[] m_Neighbours;
		private bool m_Invisible;
		private int m_BreakLines;

		public Face()
		{
			this.EdgePoints = new List<TopographyPoint>();
		}

		public int FaceNumber
		{
			get { return this.m_FaceNumber; }
			set { this.m_FaceNumber = value; }
		}

		public List<TopographyPoint> EdgePoints
		{
			get { return this.m_EdgePoints; }
			set { this.m_EdgePoints = value; }
		}

		/// <summary>
		/// Gets or sets array of face id that are neighbours of this face
		/// Neighbours are 'organized' according to the corresponding faces's EdgePoints elements
		///	Neighbours[0] is the face whose EdgePoints[0] is common with this face
		///	Neighbours[1] is the face whose EdgePoints[1] is common with this face
		///	Neighbours[2] is the face whose EdgePoints[2] is common with this face
		/// DON'T CHANGE EdgePoints ARRAY OF THIS FACE AFTER LOADING NEIGHBOURS!
		/// </summary>
		public int[] Neighbours
		{
			get { return this.m_Neighbours; }
			set { this.m_Neighbours = value; }
		}

		/// <summary>
		/// In export to 12d flag Invisible avoids application of VP label to face
		/// </summary>
		public bool IsInvisible
		{
			get { return this.m_Invisible; }
			set { this.m_Invisible = value; }
		}
		/// <summary>
		/// mark Breaklines
		/// </summary>
		public int BreakLines
		{
			get { return this.m_BreakLines; }
			set { this.m_BreakLines = value; }
		}
	}
}
