using System;

namespace PlateMath
{
	internal static class MathConstants
	{
		public const double Pi = Math.PI;

		/// <summary>
		/// Absolute tolerance for floating-point comparisons.
		/// </summary>
		public const double Tolerance = 1E-05;

		/// <summary>
		/// Example: 90 * DegreesToRadians gives Pi / 2.
		/// </summary>
		public const double DegreesToRadians = Math.PI / 180.0;

		public const double RadiansToDegrees = 180.0 / Math.PI;
	}
}
