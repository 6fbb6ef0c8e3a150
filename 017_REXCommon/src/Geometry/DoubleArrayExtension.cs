namespace REX.Common.Geometry
{
    /// <summary>
    /// Provides extention methods for array of double XYZ points
    /// </summary>
    internal static class DoubleArrayExtension
    {
        /// <summary>
        /// get a value of X ordinate
        /// </summary>
        public static double X(this double[] ptArray)
        {
            return ptArray[0];
        }

        /// <summary>
        /// get a value of Y ordinate
        /// </summary>
        public static double Y(this double[] ptArray)
        {
            return ptArray[1];
        }
        /// <summary>
        /// get a value of Z ordinate
        /// </summary>
        public static double Z(this double[] ptArray)
        {
            return ptArray[2];
        }

        /// <summary>
        /// get a number of points in a double aray
        /// </summary>
        public static int PointsCount(this double[] ptArray)
        {
            // Points are stored flat as X,Y,Z triples; trailing values that do not fill a triple
            // are ignored, e.g. length 7 gives 2.
            return ptArray.Length / 3;
        }

        /// <summary>
        /// get a double point with index
        /// </summary>
        public static double[] get_Item(this double[] ptArray, int index)
        {
            // Returns a new 3-element copy, so changing it does not change the source array, e.g.
            // index 2 reads elements 6, 7 and 8.
            double[] point = new double[3];
            point[0] = ptArray[index * 3];
            point[1] = ptArray[index * 3 + 1];
            point[2] = ptArray[index * 3 + 2];
            return point;
        }

        /// <summary>
        /// get an ordinate value
        /// </summary>
        public static double get_Item(this double[] ptArray, int ptIndex, int index)
        {
            // index selects the ordinate, 0 to 2; larger values read into the next point rather
            // than failing.
            return ptArray[ptIndex * 3 + index];
        }
    }
}
