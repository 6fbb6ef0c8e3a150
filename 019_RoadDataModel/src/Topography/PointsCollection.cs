/*
 * Serializable list of TopographyPoint values that adds no members.
 */
using System;
using System.Collections.Generic;

namespace RoadDataModel.Topography
{
  [Serializable]
	public class PointsCollection : List<TopographyPoint>
	{
	}
}
