namespace BarAngles
{
    using System;

    internal static class MathConstants
    {
        public const Double Pi = Math.PI;
        /// <summary>
        /// Tolerance used when comparing doubles for equality.
        /// </summary>
        public const Double Epsilon = 1.0E-5; // Tolerance
        public const Double DegreesToRadians = Math.PI / 180;
        public const Double RadiansToDegrees = 180 / Math.PI;

        public static int ToDegreesRounded(Double radians)
        {
            // The angle is rounded to the nearest whole degree. Math.Round uses banker's rounding,
            // so 0.5236 rad gives 30 and an exact 0.5 goes to the even neighbour.
            return (int)Math.Round(radians * RadiansToDegrees);
        }

        public static Double ToRadians(int degrees)
        {
            // Degrees are converted to radians, so 90 gives about 1.5708.
            return degrees * DegreesToRadians;
        }
    }
}
