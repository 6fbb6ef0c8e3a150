using System;

namespace BarAngles
{
    /// <summary>Angle conversions for the bar records, which keep hook angles in whole degrees.</summary>
    internal static class AngleUtils
    {
        /// <summary>The angle in radians as whole degrees, rounded: pi/2 gives 90, about 2.356 gives 135.</summary>
        public static int ToDegreesRounded(double radians)
        {
            return (int)Math.Round(radians * 180.0 / Math.PI);
        }
    }
}
