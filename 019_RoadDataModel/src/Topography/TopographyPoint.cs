/*
 * Serializable point with X, Y, an optional Z and an Id.
 */
using System;

namespace RoadDataModel.Topography
{
  [Serializable]
	public struct TopographyPoint
	{
		public double X;
		public double Y;
		public double? Z;
		public int Id;
	}
}
