/*
 * Converts REXxyz points to and from flat double arrays of x, y, z triples, for one point or a
 * whole list; each conversion builds a new point or array.
 */
using System.Collections.Generic;

namespace REX.Common.Geometry
{
    internal static class REXXYZExtension
    {
        /// <summary>
        /// Extension Method to get a clone for the REXxyz point
        /// </summary>
        public static REXxyz Clone(this REXxyz pt)
        {
            return new REXxyz(pt.x, pt.y, pt.z);
        }

        /// <summary>
        /// Extension method to return a double array in a point.
        /// </summary>
        public static double[] getDblArray(this REXxyz pt)
        {
            double[] aux = new double[3];
            aux[0] = pt.x;
            aux[1] = pt.y;
            aux[2] = pt.z;

            return aux;
        }

        public static double[] getDblArray(this IList<REXxyz> array)
        {
            // Point i fills slots 3i, 3i+1 and 3i+2, so two points give six doubles with the
            // second x at index 3. An empty list gives an empty array.
            double[] result = new double[array.Count * 3];

            for (int i = 0; i < array.Count; i++)
            {
                REXxyz pt = array[i];
                result[i * 3] = pt.x;
                result[i * 3 + 1] = pt.y;
                result[i * 3 + 2] = pt.z;
            }

            return result;
        }

        public static REXxyz getXYZ(this double[] pt)
        {
            // Only the first three elements are read, and any further ones are ignored.
            return new REXxyz(pt[0], pt[1], pt[2]);
        }

        public static IList<REXxyz> getXYZArray(this double[] array)
        {
            List<REXxyz> result = new List<REXxyz>();

            // The point count and each coordinate come from DoubleArrayExtension, so this reads
            // back whatever layout it defines.
            for (int i = 0; i < DoubleArrayExtension.PointsCount(array); i++)
            {
                result.Add(new REXxyz(DoubleArrayExtension.get_Item(array, i, 0), DoubleArrayExtension.get_Item(array, i, 1), DoubleArrayExtension.get_Item(array, i, 2)));
            }

            return result;
        }
    }
}
