/*
 * Angle constants and conversions between radians and degrees; the radians-to-degrees direction
 * rounds to a whole degree.
 */
using System;

namespace MathUtilities
{
    internal static class AngleHelper
    {
        public const double Pi = Math.PI;
        public const double Epsilon = 0.00001;
        public const double DegreesToRadiansFactor = Math.PI / 180.0;
        public const double RadiansToDegreesFactor = 180.0 / Math.PI;

        public static int RadiansToDegreesRounded(double radians)
        {
            // Math.Round sends midpoints to the even integer, so 0.5 degree gives 0 and 1.5 gives
            // 2, while Math.PI / 4 gives 45.
            return (int)Math.Round(radians * RadiansToDegreesFactor);
        }

        public static double DegreesToRadians(int degrees)
        {
            return ((double)degrees) * DegreesToRadiansFactor;
        }
    }
}
