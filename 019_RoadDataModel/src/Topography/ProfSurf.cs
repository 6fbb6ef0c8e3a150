/*
 * Serializable type holding only a Name; VerticalProfile keeps a list of these.
 */
using System;


namespace RoadDataModel.Topography
{
  [Serializable]
	public class ProfSurf
	{
		private string m_Name;

		public ProfSurf()
		{
			throw new Exception("not implemented");			
		}

		public string Name
		{
			get { return this.m_Name; }
			set { this.m_Name = value; }
		}

	}
}
