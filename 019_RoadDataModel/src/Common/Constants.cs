namespace RoadDataModel.Common
{
	using System;

	/// <summary>
	/// Class wiht all Constants
	/// </summary>
	[Serializable]
	public static class Constants
	{
		/// <summary>
		/// percentOffset of TerrainSelector
		/// </summary>
		public const double TerrainSelectorDefaultPercentOffset = 0.1;
		/// <summary>
		/// Minimal road length allowed by UI
		/// </summary>
		public const double MinimalRoadLength = 5.0;
		/// <summary>
		/// Maxmal road length allowed by UI
		/// </summary>
		public const double MaximalRoadLength = 2000.0;
		/// <summary>
		/// Delta fo rthe last point before end of the section
		/// </summary>
		public const double DeltaForLastPoint = 0.01;
		/// <summary>
		/// Delta for cross section position definition points
		/// </summary>
		public const double CrossSectionDefinitionStep = 0.05;
		/// <summary>
		/// Property defines that what ratio of length is
		/// Existing part in comparsion to Projected part in CsComparer
		/// </summary>
		public static double ExistingVsProjectesCSProportion = 0.6;
		/// <summary>
		/// CrossSection name default rounding
		/// </summary>
		public static int NewCrossectionNameRounding = 3;
		/// <summary>
		/// The step length for crossection drawing
		/// </summary>
		public static double DistanceStep = 1.0;
		/// <summary>
		/// Mimimal distance between two cross sections in design mode
		/// </summary>
		public const double MimimalDistanceBetweenCS = 3.0;
		/// <summary>
		/// default cross section distance
		/// </summary>
		public static double DefaultCrossSectionDistance = 10.0;
		/// <summary>
		/// Precision for double comparsion
		/// </summary>
		public static double DeltaInDoubleComparsion = 0.001;
		/// <summary>
		/// Precision for double comparsion for double values
		/// </summary>
		public static double DeltaInDoubleComparsionDoublePrecision = 0.000001;
		/// <summary>
		/// Double round value
		/// </summary>
		public static int DoubleRoundValue = 7;
		/// <summary>
		/// Default Vertical profile height
		/// </summary>
		public const double DefaultVerticalProfileHeight = 500.0;
		/// <summary>
		/// Max crossection slope
		/// </summary>
		public const double MaxCrossectionSlope = 6; // (%)
		/// <summary>
		/// Max crossection line width
		/// </summary>
		public const double MaxCrossectionLineWidth = 50.0;
		/// <summary>
		/// Min crossection line width
		/// </summary>
		public const double MinCrossectionLineWidth = 1.0;
		/// <summary>
		/// Delta for clothoid tangent traingle calculation
		/// </summary>
		public static double DeltaClothoidTangent = DeltaForLastPoint;
		/// <summary>
		/// Default line width
		/// </summary>
		private static double defaultLineWidth = 2.0;
		/// <summary>
		/// Default line width
		/// </summary>
		public static double DefaultLineWidth
		{
			// Backing field is static and shared, so a set here changes the default width for
			// every later caller in the process.
			get { return defaultLineWidth; }
			set { defaultLineWidth = value; }
		}
		/// <summary>
		/// Default line slope
		/// </summary>
		public static double DefaultLineSlope = 2.0;
		/// <summary>
		/// Max pgl offset
		/// </summary>
		public const double MaxPglOffset = 50.0;
		/// <summary>
		/// Min pgl offset
		/// </summary>
		public const double MinPglOffset = -50.0;
		/// <summary>
		/// Max inforce radius
		/// </summary>
		public const double MaxRadius = 100000.0;
		/// <summary>
		/// pi/180
		/// </summary>
		public const double DegreesToRadians = 0.0174532925;
		/// <summary>
		/// 1/pi*180
		/// </summary>
		public const double RadiansToDegrees = 57.2957795;
		/// <summary>
		/// Maximal X or Y value allowed
		/// </summary>
		public const double MaxPointValue = 10000000;
		/// <summary>
		/// Minimal X or Y value allowed
		/// </summary>
		public const double MinPointValue = -10000000;
	}
}
