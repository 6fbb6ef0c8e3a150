/*
 * Serializable container for a vertical profile: a name, an object guid string, and lists of
 * ProfSurf surfaces and ProfAlign alignments.
 */
using System;
using System.Collections.Generic;

namespace RoadDataModel.Road
{
	[Serializable]
	public class VerticalProfile
	{
		private string m_ObjectGuid;
		private string m_Name;
		private List<RoadDataModel.Topography.ProfSurf> m_Surfaces;
		private List<ProfAlign> m_ProfileAlignments;
		/// <summary>
		/// Both lists start empty rather than null, so callers can add to them directly; the
		/// setters can still replace them, including with null.
		/// </summary>
		public VerticalProfile()
		{
			this.Surfaces = new List<RoadDataModel.Topography.ProfSurf>();
			this.ProfileAlignments = new List<ProfAlign>();
		}
		public string Name
		{
			get { return this.m_Name; }
			set { this.m_Name = value; }
		}

		public List<RoadDataModel.Topography.ProfSurf> Surfaces
		{
			get { return this.m_Surfaces; }
			set { this.m_Surfaces = value; }
		}

		public List<ProfAlign> ProfileAlignments
		{
			get { return this.m_ProfileAlignments; }
			set { this.m_ProfileAlignments = value; }
		}

		public string ObjectGuid
		{
			get { return this.m_ObjectGuid; }
			set { this.m_ObjectGuid = value; }
		}
	}
}
