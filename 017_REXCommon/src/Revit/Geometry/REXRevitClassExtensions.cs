using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Common.Geometry;

namespace REX.Common.Revit.Geometry
{
    /// <summary>
    /// Класс расширения для стандартных классов Revit API,
    /// для облегчения работы с геометрическими объектами
    /// </summary>
    static class REXRevitClassExtensions
    {
        /// <summary>
        /// Клонирует точку.
        /// </summary>
        /// <param name="pt">Точка, для клонирования.</param>
        /// <returns>Точка.</returns>
        public static XYZ Clone(this XYZ pt)
        {
            return new XYZ(pt.X, pt.Y, pt.Z);
        }

        /// <summary>
        /// Получить точку как динамический возвращаемый массив.
        /// </summary>
        /// <param name="pt">Точка.</param>
        /// <returns>Массив.</returns>
        public static double[] getDblArray(this XYZ pt)
        {
            double[] doubleArray = new double[3];
            doubleArray[0] = pt.X;
            doubleArray[1] = pt.Y;
            doubleArray[2] = pt.Z;
            return doubleArray;
        }

        /// <summary>
        /// Получить массив точек,
        /// представленных массивом типа double.
        /// </summary>
        /// <param name="array">Массив REVIT-точек.</param>
        /// <returns>Массив типа double.</returns>
        public static double[] getDblArray(this IList<XYZ> array)
        {
            // Points are packed flat as x, y, z triples: two points give six numbers, with point i
            // at index i*3.
            double[] dblArray = new double[array.Count*3];
            for(int i = 0; i < array.Count; i++ )
            {
                XYZ pt = array[i];
                dblArray[i*3] = pt.X;
                dblArray[i*3+1] = pt.Y;
                dblArray[i*3+2] = pt.Z;
            }
            return dblArray;
        }

        /// <summary>
        /// Получить REVIT точку из массива типа double.
        /// </summary>
        /// <param name="pt">Массив.</param>
        /// <returns>REVIT точка.</returns>
        public static XYZ getXYZ(this double[] pt)
        {
            // The array must hold at least three values; any beyond the third are ignored.
            return new XYZ(pt[0], pt[1], pt[2]);
        }

        /// <summary>
        /// Получить массив REVIT точек из массива типа double.
        /// </summary>
        /// <param name="array">Массив.</param>
        /// <returns>Массив REVIT точек.</returns>
        public static XYZArray getXYZArray(this double[] array)
        {
            // Reads the array as a flat run of x, y, z triples, one host point per triple, in
            // order.
            XYZArray XYZArray = new XYZArray();
            for (int i = 0; i < array.PointsCount(); i++)
            {
                XYZArray.Add(new XYZ(DoubleArrayExtension.get_Item(array, i, 0), DoubleArrayExtension.get_Item(array, i, 1), DoubleArrayExtension.get_Item(array, i, 2)));
            }
            return XYZArray;
        }
    }
}
