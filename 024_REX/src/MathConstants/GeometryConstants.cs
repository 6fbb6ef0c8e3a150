using System;

namespace MathConstants
{
	/// <summary>
	/// Some auxiliaries used in connection classes.
	/// </summary>
	internal static class GeometryConstants
	{
		public const double Pi = Math.PI;
		/// <summary>
		/// Tolerance for geometric comparisons in connection units.
		/// </summary>
		public const double Epsilon = 1.0e-5;
		public const double DegToRad = Pi / 180.0;
		public const double RadToDeg = 180.0 / Pi;

		static GeometryConstants()
		{
		}
	}
}
