namespace AngleConversion
{
    /// <summary>
    /// Converts hook and bend angles between the radians kept in the hook lists and the whole
    /// degrees of the bar norms and the analysis program.
    /// </summary>
    internal static class AngleConverter
    {
        public static double ToRadians(int degrees)
        {
            return degrees * System.Math.PI / 180.0;
        }

        public static double ToDegrees(double radians)
        {
            return radians * 180.0 / System.Math.PI;
        }

        /// <summary>
        /// The bend angle in whole degrees, rounded to the nearest degree.
        /// </summary>
        public static int ToBendAngle(double radians)
        {
            return (int)System.Math.Round(ToDegrees(radians));
        }
    }
}
