using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Common;
using VectorMath;

namespace App.RevitGeometry
{
    internal static class XyzExtensions
    {
        /// <summary>
        /// Клонирует точку
        /// </summary>
        /// <param name="p">Исходная точка</param>
        /// <returns>Копия точки</returns>
        public static XYZ Copy(this XYZ p)
        {
            return new XYZ(p.X, p.Y, p.Z);
        }

        /// <summary>
        /// Создание массива чисел из точки
        /// </summary>
        /// <param name="p">Точка</param>
        /// <returns>Массив чисел</returns>
        public static double[] ToDoubleArray(this XYZ p)
        {
            double[] pt = new double[3];
            pt[0] = p.X;
            pt[1] = p.Y;
            pt[2] = p.Z;

            return pt;
        }

        /// <summary>
        /// Создание массива чисел из точек
        /// </summary>
        /// <param name="points">Точки</param>
        /// <returns>Массив чисел</returns>
        public static double[] ListToDoubleArray(this IList<XYZ> points)
        {
            // The result is laid out flat as x,y,z per point, so two points give 6 numbers, with
            // point i starting at index 3*i. An empty list gives an empty array.
            double[] flat_points = new double[points.Count * 3];
            for (int i = 0; i < points.Count; ++i)
            {
                XYZ p = points[i];
                flat_points[i * 3] = p.X;
                flat_points[i * 3 + 1] = p.Y;
                flat_points[i * 3 + 2] = p.Z;
            }

            return flat_points;
        }

        /// <summary>
        /// Converts numbers array to XYZ
        /// </summary>
        /// <param name="n">Массив чисел</param>
        /// <returns>Точка</returns>
        public static XYZ ToXyz(this double[] n)
        {
            // Reads only the first three entries; a shorter array throws IndexOutOfRangeException.
            return new XYZ(n[0], n[1], n[2]);
        }

        /// <summary>
        /// Converts numbers array to XYZArray
        /// </summary>
        /// <param name="n">Массив чисел</param>
        /// <returns>Массив точек</returns>
        public static XYZArray ToXyzArray(this double[] n)
        {
            XYZArray points = new XYZArray();
            // This is the reverse of ListToDoubleArray; the point count and component lookup come
            // from VectorExtensions.
            for (int i = 0; i < VectorExtensions.PointCount(n); ++i)
            {
                points.Add(new XYZ(VectorExtensions.GetComponent(n, i, 0), VectorExtensions.GetComponent(n, i, 1), VectorExtensions.GetComponent(n, i, 2)));
            }

            return points;
        }
    }
}
