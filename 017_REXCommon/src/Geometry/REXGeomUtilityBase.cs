using System;
using System.Collections.Generic;
using Autodesk.Common;

namespace REX.Common.Geometry
{
    using Math = System.Math;
    /// <summary>
    /// Holds only static members plus the nested TransformREXxyz type, so the methods share no
    /// state except Epsilon and callers use them without an instance.
    /// </summary>
    public class REXGeomUtilityBase
    {
        /// <summary>
        /// Absolute tolerance in the same units as the coordinates, read by IsEqual, SubXYZ,
        /// PointOnLine, CheckTheSamePoint, the parallel tests and most sign tests; it is public,
        /// static and writable, so assigning it changes the behaviour of every method for every
        /// caller at once.
        /// </summary>
        public static double Epsilon = 0.005;

        /// <summary>
        /// Strict comparison of the absolute difference: 1.0 and 1.004 count as equal, 1.0 and
        /// 1.006 do not; any NaN input gives false.
        /// </summary>
        public static bool IsEqual(double val1, double val2)
        {
            return Math.Abs(val1 - val2) < Epsilon;
        }
        /// <summary>
        /// Same strict band around zero, so at the default Epsilon values in (-0.005, 0.005) are
        /// treated as zero.
        /// </summary>
        public static bool IsZero(double val)
        {
            return IsEqual(val, 0);
        }

        /// <summary>
        /// Both comma and period are normalised to the culture's decimal separator before parsing,
        /// so "2,5" and "2.5" both pass under any culture; the parsed value is discarded and only
        /// success is reported. Value must not be null, since ConvertValue reads its Length.
        /// </summary>
        public static bool IsNumeric(string Value)
        {
            double val_out = 0;
            System.Globalization.NumberFormatInfo culNumFormat = AResourcesControlCultureManager.UserCurrentUICulture.NumberFormat;
            // NumberStyles.Number allows surrounding whitespace, a leading or trailing sign, a
            // decimal point and group separators of the supplied culture, but not exponents or
            // currency symbols.
            if (double.TryParse(ConvertValue(Value), System.Globalization.NumberStyles.Number, 
                culNumFormat, out val_out))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Every ',' and '.' becomes the culture's NumberDecimalSeparator, so group separators are
        /// not kept: under a culture using '.' the text "1,234.5" turns into "1.234.5", which
        /// IsNumeric then rejects; all other characters pass through unchanged.
        /// </summary>
        public static string ConvertValue(string Value)
        {
            string returnValue = "";
            
            System.Globalization.NumberFormatInfo culNumFormat = AResourcesControlCultureManager.UserCurrentUICulture.NumberFormat;
            for (int i = 0; i < Value.Length; i++)
            {
                string valChar = Value.Substring(i, 1);
                if ("," == valChar || "." == valChar)
                {
                    valChar = culNumFormat.NumberDecimalSeparator;
                }
                // Inserting at the current length appends the character; each pass allocates a new
                // string, so cost grows with the square of the input length.
                returnValue = returnValue.Insert(returnValue.Length, valChar);
            }
            return returnValue;
        }

        /// <summary>
        /// сортировка массива 1 - мерного.
        /// </summary>
        /// <param name="d">Сортируемый массив</param>
        public static void QuickSort(ref double[] d)
        {
            // Sorts the whole array in place in ascending order using its own bounds; the array
            // must hold at least one element, because reading the pivot d[MinIndx] throws
            // IndexOutOfRangeException on an empty array. The ref parameter is never reassigned;
            // swaps happen on the caller's array.
            QuickSort(ref d, d.GetLowerBound(0), d.GetUpperBound(0));
        }

        /// <summary>
        /// Алгоритм сортировки массива 1 - мерного Quicksort (быстрой сортировки).
        /// </summary>
        /// <param name="d">Сортируемый массив</param>
        /// <param name="MinIndx">Номер начального элемента участка, меньше которого сортировка не выполняется</param>
        /// <param name="MaxIndx">Номер конечного элемента участка, больше которого сортировка не выполняется</param>
        private static void QuickSort(ref double[] d, int MinIndx, int MaxIndx)
        {
            int i = MinIndx;
            int j = MaxIndx;
            // The first element of the range is the pivot (Hoare-style partition); input that is
            // already sorted makes each split remove one element, giving quadratic time and
            // recursion as deep as the range. Trace for {3,1,2}: pivot 3, the scans meet at i=0,
            // j=2 and swap to {2,1,3}, then the left part {2,1} is sorted, giving {1,2,3}.
            double middle = d[MinIndx];
            do
            {
                // The scans stop on the pivot value itself, so i and j stay inside the range
                // without bounds checks, since the pivot or a value swapped past it always halts
                // them.
                while (d[i] < middle) //идём наверх, пока условие плохое
                    ++i;
                while (middle < d[j]) //..аналогично снизу
                    --j;
                // After a swap both indices step past the exchanged pair; the loop ends once they
                // cross, leaving [MinIndx..j] not greater than the pivot and [i..MaxIndx] not
                // smaller.
                if (i <= j) //если есть что менять
                {
                    double tmp = d[i];
                    d[i] = d[j];
                    d[j] = tmp;
                    ++i;
                    --j; //всё поменяли, учтём
                }
            }
            while (i <= j); //вроде всё отсортировано
            // Each side is recursed into only when it has two or more elements; a range of length
            // one is already in place.
            if (MinIndx < j) //рекурсия для меньшего раздела
                QuickSort(ref d, MinIndx, j);
            if (i < MaxIndx) //для большего раздела
                QuickSort(ref d, i, MaxIndx);
        }

        /// <summary>
        /// сортировка массива 2 - мерного по строке.
        /// </summary>
        /// <param name="d">Сортируемый массив</param>
        /// <param name="Indx">Строка, по которой происходит сортировка</param>
        public static void QuickSortSpec(ref double[,] d, int Indx)
        {
            // Treats each column (second index) as one record and orders the columns by their
            // value in row Indx, e.g. {{3,1},{30,10}} sorted on row 0 becomes {{1,3},{10,30}};
            // Indx must be a valid row index and the array must have at least one column.
            QuickSortSpec(ref d, Indx, d.GetLowerBound(1), d.GetUpperBound(1));
        }

        /// <summary>
        /// Алгоритм сортировки Quicksort (Быстрой сортировки) массива 2 - мерного по строке.
        /// </summary>
        /// <param name="d">Сортируемый массив</param>
        /// <param name="Indx">Строка, по которой происходит сортировка</param>
        /// <param name="MinIndx">Номер начального элемента участка, меньше которого сортировка не выполняется</param>
        /// <param name="MaxIndx">Номер конечного элемента участка, больше которого сортировка не выполняется</param>
        private static void QuickSortSpec(ref double[,] d, int Indx, int MinIndx, int MaxIndx)
        {
            int i = MinIndx;
            int j = MaxIndx;
            // Same partition scheme as QuickSort, but the pivot and all comparisons read only row
            // Indx.
            double middle = d[Indx, MinIndx];
            do
            {
                while (d[Indx, i] < middle) //идём наверх, пока условие плохое
                    ++i;
                while (middle < d[Indx, j]) //..аналогично снизу
                    --j;
                if (i <= j) //если есть что менять в i и j
                {
                    // A swap exchanges the whole column across every row, so the values in the
                    // other rows stay attached to their key.
                    for (int k = d.GetLowerBound(0); k <= d.GetUpperBound(0); k++)
                    {                        
                        double tmp = d[k, i];
                        d[k, i] = d[k, j];
                        d[k, j] = tmp;
                    }
                    ++i;
                    --j; //всё поменяли, учтём
                }
            }
            while (i <= j); //вроде всё отсортировано
            if (MinIndx < j) //рекурсия для меньшего раздела
                QuickSortSpec(ref d, Indx, MinIndx, j);
            if (i < MaxIndx) //для большего раздела
                QuickSortSpec(ref d, Indx, i, MaxIndx);
        }

        /// <summary>
        /// Euclidean distance using only the first three entries; longer arrays have the rest
        /// ignored and shorter ones throw. For (0,0,0) and (3,4,0) the result is 5.
        /// </summary>
        public static double GetLength(double[] p1, double[] p2)
        {
            double p3 = p1[0] - p2[0];
            double p4 = p1[1] - p2[1];
            double p5 = p1[2] - p2[2];
            return Math.Sqrt(p3 * p3 + p4 * p4 + p5 * p5);
        }
        /// <summary>
        /// Length of a vector from its first three components; UnitVector and AngleBetweenVect
        /// build on it.
        /// </summary>
        public static double GetLength(double[] vector)
        {
            double p1 = vector[0];
            double p2 = vector[1];
            double p3 = vector[2];
            return Math.Sqrt(p1 * p1 + p2 * p2 + p3 * p3);
        }
        /// <returns>Угол имеет тип double и лежит в диапозоне 0;pi (0,180 degree)</returns>        

        public static double AngleBetweenVect(double[] Vect1, double[] Vect2)
        {
            // Returns the angle in radians in [0, pi]; when either vector has zero length temp
            // stays 1 and the result is 0 rather than NaN.
            double Length1 = GetLength(Vect1);
            double Length2 = GetLength(Vect2);
            double temp = 1;
            if (Length1 * Length2 > 0)
            {
                // The cosine is clamped to [-1, 1] because rounding can push it just outside, and
                // Math.Acos would then return NaN. Example: (1,0,0) and (0,2,0) give dot 0 over
                // lengths 1*2, so acos(0) = pi/2.
                temp = Math.Max(-1.0, Math.Min(1.0, MultiplyScalar(Vect1, Vect2) / (Length1 * Length2)));
            }
            return Math.Acos(temp);            
        }

        /// <summary>
        /// вычитание
        /// </summary>
        /// <param name="pEnd">Уменьшаемый вектор</param>
        /// <param name="pStart">Вычитаемый вектор</param>
        /// <returns>Вектор разницы.</returns>
        public static double[] SubXYZ(double[] pEnd, double[] pStart)
        {
            // Computes pEnd minus pStart component by component.
            double p1 = pEnd[0] - pStart[0];
            double p2 = pEnd[1] - pStart[1];
            double p3 = pEnd[2] - pStart[2];
            // Components smaller than Epsilon in magnitude are forced to exactly 0, so (1.003,2,0)
            // minus (1,0,0) gives (0,2,0); PointOnLine, PointCorssLine2D and GetTypeLineOrient
            // rely on this to treat almost axis-aligned segments as aligned.
            if (Math.Abs(p1) < Epsilon)
                p1 = 0;
            if (Math.Abs(p2) < Epsilon)
                p2 = 0;
            if (Math.Abs(p3) < Epsilon)
                p3 = 0;
            return new double[] { p1, p2, p3 };
        }
        /// <summary>
        /// Возвращает точку по индексу из плоского массива координат (x1,y1,z1,...)
        /// </summary>
        public static double[] GetXYZ(double[] pts, int index)
        {
            // Reads point number index from a flat x,y,z array; an empty array or an index outside
            // the computed count returns null instead of throwing.
            if (pts.GetLength(0) > 0)
            {                
                // The point count uses integer division of the length plus one by three; a 9-value
                // array yields 3 points.
                int count = (pts.GetLength(0) + 1) / 3;
                if (index >= 0 && index < count)
                {
                    double[] result = new double[3];
                    // Point index occupies offsets 3*index to 3*index+2, so index 1 reads pts[3],
                    // pts[4] and pts[5]; the result is a new array.
                    result[0] = pts[index * 3];
                    result[1] = pts[index * 3 + 1];
                    result[2] = pts[index * 3 + 2];
                    return result;
                }
            }
            return null;
        }
        /// <summary>
        /// Adds component by component into a new array; unlike SubXYZ, small values are not
        /// snapped to zero.
        /// </summary>
        public static double[] AddXYZ(double[] p1, double[] p2)
        {
            double p11 = p1[0] + p2[0];
            double p12 = p1[1] + p2[1];
            double p13 = p1[2] + p2[2];
            return new double[] { p11, p12, p13 };
        }

        /// <summary>
        /// Scales each component by ratio into a new array; the input array is not changed.
        /// </summary>
        public static double[] MultiplyVector(double[] vector, double ratio)
        {
            double p1 = vector[0] * ratio;
            double p2 = vector[1] * ratio;
            double p3 = vector[2] * ratio;
            return new double[] { p1, p2, p3 };
        }
        /// <summary>
        /// Right-handed cross product vector1 x vector2, giving the same values as CrossProduct:
        /// (1,0,0) x (0,1,0) = (0,0,1).
        /// </summary>
        public static double[] MultiplyVector(double[] vector1, double[] vector2)
        {
            double _x = vector1[1] * vector2[2] - vector1[2] * vector2[1];
            double _y = vector1[2] * vector2[0] - vector1[0] * vector2[2];
            double _z = vector1[0] * vector2[1] - vector1[1] * vector2[0];
            return new double[] { _x, _y, _z };
        }
        /// <summary>
        /// Dot product of the first three components; same formula as DotProduct.
        /// </summary>
        public static double MultiplyScalar(double[] vector1, double[] vector2)
        {
            return vector1[0] * vector2[0] + vector1[1] * vector2[1] + vector1[2] * vector2[2];
        }
        public static double[] UnitVector(double[] vector)
        {
            double len = GetLength(vector);
            double _x;
            double _y;
            double _z;
            double[] retvalue;
            // Only an exact zero length is special-cased and returns (0,0,0), which callers such
            // as PointCorssLine2D and PerpendicularVectors then treat as a zero vector; any
            // non-zero length, however tiny, is divided through.
            if (len != 0)
            {
                _x = vector[0] / len;
                _y = vector[1] / len;
                _z = vector[2] / len;
                retvalue = new double[3];
                retvalue[0] = _x;
                retvalue[1] = _y;
                retvalue[2] = _z;
                return retvalue;
            }
            return new double[3];
        }

        /// <summary>
        /// Builds a frame whose BasisZ is the normalised plane normal and whose BasisX and BasisY
        /// are unit vectors in the plane; the in-plane X direction is arbitrary but fixed for a
        /// given input.
        /// </summary>
        public static TransformDbl GetAnyTransformOfPlane(double[] Origin, double[] Normal)      
        {   
            // D makes A*x + B*y + C*z + D = 0 hold for every point of the plane, which the next
            // lines solve for z.
            double D=GetD(Origin,Normal);
            
            double A = Normal[0];
            double B = Normal[1];
            double C = Normal[2];
            // Picks a second plane point one unit further in x and y and solves the plane equation
            // for its z; the vector from Origin to it lies in the plane. Example: Origin (0,0,0),
            // Normal (0,0,1) give the point (1,1,0), so BasisX = (0.707,0.707,0), BasisY =
            // (-0.707,0.707,0), BasisZ = (0,0,1).
            double Px1 = Origin[0] + 1;
            double Py1 = Origin[1] + 1;
            double Pz1 = 0;
            double[] AT1X;
            // The division by C happens only when C is clearly non-zero; otherwise the plane is
            // (nearly) vertical, and global Z, which is perpendicular to a normal with C = 0,
            // becomes the in-plane X direction.
            if (Math.Abs(C) > Epsilon)
            {
                Pz1= -(A * Px1 + B * Py1 + D) / C;
                AT1X = NewPoint(Px1 - Origin[0], Py1 - Origin[1], Pz1 - Origin[2]);
            }
            else
            {
                AT1X = NewPoint(0, 0, 1);
            }
            // Normal x X is perpendicular to both, so the three axes are mutually perpendicular
            // and X x Y points along the normal, giving a right-handed frame.
            double[] AT1Y = MultiplyVector(Normal, AT1X);
            TransformDbl retvalue = new TransformDbl();
            retvalue.BasisX = UnitVector(AT1X);
            retvalue.BasisY = UnitVector(AT1Y);
            retvalue.BasisZ = UnitVector(Normal);
            // Origin is stored as the caller's array reference, not a copy, so later changes to
            // that array move the transform's origin.
            retvalue.Origin = Origin;            
            return retvalue;
        }

        /// <summary>
        /// Calculates inverse matrix
        /// </summary>
        /// <param name="trans"></param>
        /// <returns></returns>
        public static TransformDbl InverseTransform(TransformDbl trans)
        {
            TransformDbl retValue = new TransformDbl();
            // The nine basis values are read as a 3x3 matrix whose rows are BasisX, BasisY and
            // BasisZ, matching how TransformSinglePt2Global combines them.
            double a11 = trans.BasisX[0];
            double a12 = trans.BasisX[1];
            double a13 = trans.BasisX[2];
            double a21 = trans.BasisY[0];
            double a22 = trans.BasisY[1];
            double a23 = trans.BasisY[2];
            double a31 = trans.BasisZ[0];
            double a32 = trans.BasisZ[1];
            double a33 = trans.BasisZ[2];
            double dx = trans.Origin[0];
            double dy = trans.Origin[1];
            double dz = trans.Origin[2];
            // Determinant by the rule of Sarrus; an orthonormal frame gives 1 or -1.
            double denom = a11 * a22 * a33 + a12 * a23 * a31 + a13 * a21 * a32- a31 * a22 * a13 - a32 * a23 * a11 - a33 * a21 * a12;
            // A determinant within Epsilon of zero returns null, so callers must check for null;
            // with the default Epsilon a basis whose determinant is below 0.005, for example all
            // axes of length 0.1 (determinant 0.001), is refused as well.
            if (IsEqual(denom, 0))
                return null;
            // Each entry is a cofactor divided by the determinant, arranged so the result's
            // BasisX, BasisY and BasisZ are the rows of the inverse matrix; for an orthonormal
            // basis this equals the transposed basis.
            retValue.BasisX[0] = (a22 * a33 - a32 * a23) / denom;
            retValue.BasisX[1] = -(a12 * a33 - a32 * a13) / denom;
            retValue.BasisX[2] = (a12 * a23 - a22 * a13) / denom;
            retValue.BasisY[0] = -(a21 * a33 - a31 * a23) / denom;
            retValue.BasisY[1] = (a11 * a33 - a31 * a13) / denom;
            retValue.BasisY[2] = -(a11 * a23 - a21 * a13) / denom;
            retValue.BasisZ[0] = (a21 * a32 - a31 * a22) / denom;
            retValue.BasisZ[1] = -(a11 * a32 - a31 * a12) / denom;
            retValue.BasisZ[2] = (a11 * a22 - a21 * a12) / denom;
            // The new origin is minus the old origin mapped through the inverse basis, so
            // TransformSinglePt2Global with the result undoes the original transform. Example:
            // identity basis with origin (1,2,3) inverts to identity basis with origin (-1,-2,-3).
            retValue.Origin[0] = -(dx * retValue.BasisX[0] + dy * retValue.BasisY[0] + dz * retValue.BasisZ[0]);
            retValue.Origin[1] = -(dx * retValue.BasisX[1] + dy * retValue.BasisY[1] + dz * retValue.BasisZ[1]);
            retValue.Origin[2] = -(dx * retValue.BasisX[2] + dy * retValue.BasisY[2] + dz * retValue.BasisZ[2]);

            return retValue;
        }
        /// <summary>
        /// Dot product of two transformations.
        /// This is to chain together multiple transformation operations into a single transformation. 
        /// </summary>
        /// <param name="trans1">The first transformation</param>
        /// <param name="trans2">The second transformation</param>
        /// <returns>The  new transf</returns>

        public static TransformDbl AddTransform(TransformDbl trans1, TransformDbl trans2)
        {
            // Composes two transforms so that mapping a point with the result equals mapping it
            // with trans2 and then with trans1; each new basis vector is trans2's basis vector
            // expressed through trans1's basis, so the order of arguments matters.
            TransformDbl retValue = new TransformDbl();
            retValue.BasisX[0] = trans1.BasisX[0] * trans2.BasisX[0] + trans1.BasisY[0] * trans2.BasisX[1] + trans1.BasisZ[0] * trans2.BasisX[2];
            retValue.BasisX[1] = trans1.BasisX[1] * trans2.BasisX[0] + trans1.BasisY[1] * trans2.BasisX[1] + trans1.BasisZ[1] * trans2.BasisX[2];
            retValue.BasisX[2] = trans1.BasisX[2] * trans2.BasisX[0] + trans1.BasisY[2] * trans2.BasisX[1] + trans1.BasisZ[2] * trans2.BasisX[2];
            retValue.BasisY[0] = trans1.BasisX[0] * trans2.BasisY[0] + trans1.BasisY[0] * trans2.BasisY[1] + trans1.BasisZ[0] * trans2.BasisY[2];
            retValue.BasisY[1] = trans1.BasisX[1] * trans2.BasisY[0] + trans1.BasisY[1] * trans2.BasisY[1] + trans1.BasisZ[1] * trans2.BasisY[2];
            retValue.BasisY[2] = trans1.BasisX[2] * trans2.BasisY[0] + trans1.BasisY[2] * trans2.BasisY[1] + trans1.BasisZ[2] * trans2.BasisY[2];
            retValue.BasisZ[0] = trans1.BasisX[0] * trans2.BasisZ[0] + trans1.BasisY[0] * trans2.BasisZ[1] + trans1.BasisZ[0] * trans2.BasisZ[2];
            retValue.BasisZ[1] = trans1.BasisX[1] * trans2.BasisZ[0] + trans1.BasisY[1] * trans2.BasisZ[1] + trans1.BasisZ[1] * trans2.BasisZ[2];
            retValue.BasisZ[2] = trans1.BasisX[2] * trans2.BasisZ[0] + trans1.BasisY[2] * trans2.BasisZ[1] + trans1.BasisZ[2] * trans2.BasisZ[2];
            // The origin is trans2's origin carried into trans1's frame. Example: trans1 turns 90
            // degrees about Z (BasisX (0,1,0), BasisY (-1,0,0)) and trans2 only moves by (1,0,0);
            // the combined origin is (0,1,0).
            retValue.Origin = TransformSinglePt2Global(trans2.Origin, trans1);
            return retValue;
        }

        #region Transformations

        /// <summary>
        /// Transforms point to the Global coordinate system using a transformation.
        /// </summary>
        /// <param name="points">The point to be transformed in a local coordinate system.</param>
        /// <param name="transform">The transformation to use.</param>
        /// <returns>The transformed point back to the Global coordinate system.</returns>
        public static double[] TransformManyPt2Global(
            double[] points,
            TransformDbl transform)
        {
            // Input is a flat x,y,z array whose length must be a multiple of three, otherwise the
            // reads of the second or third coordinate run past the end and throw; the output has
            // the same length and layout.
            double[] p = new double[3];
            double[] newp = new double[points.Length];
            for (int i = 0; i < points.Length; i++)
            {
                // The loop counter is advanced twice inside the body and once by the for
                // statement, so each pass consumes one point: with 6 values the body writes
                // indices 0..2 and then 3..5.
                p[0] = points[i]; i++;
                p[1] = points[i]; i++;
                p[2] = points[i];
                // p is replaced by the array returned from TransformSinglePt2Global, a new array
                // when the transform is non-null; with a null transform the same buffer comes back
                // and the points are copied unchanged.
                p = TransformSinglePt2Global(p, transform);
                newp[i - 2] = p[0];
                newp[i - 1] = p[1];
                newp[i] = p[2];
            }
            return newp;
        }
        public static double[] TransformSinglePt2Global(
            double[] point,
            TransformDbl transform)
        {
            // Maps a local point to global as pX*BasisX + pY*BasisY + pZ*BasisZ + Origin, so the
            // basis arrays are the local axes written in global coordinates. Example: BasisX
            // (0,1,0), BasisY (-1,0,0), BasisZ (0,0,1), Origin (10,0,0) map local (1,0,0) to
            // (10,1,0). A null transform returns the input array itself, not a copy.
            if (transform != null)
            {
                double pX = point[0];
                double pY = point[1];
                double pZ = point[2];
                double[] XAxis=transform.BasisX;
                double[] YAxis=transform.BasisY;
                double[] ZAxis=transform.BasisZ;
                double[] Origin=transform.Origin;
                double x = pX * XAxis[0] + pY * YAxis[0] + pZ * ZAxis[0] + Origin[0];
                double y = pX * XAxis[1] + pY * YAxis[1] + pZ * ZAxis[1] + Origin[1];
                double z = pX * XAxis[2] + pY * YAxis[2] + pZ * ZAxis[2] + Origin[2];
                return new double[] { x, y, z };
            }
            return point;
        }
        public static double[] TransformManyPt2Local(
            double[] points,
            TransformDbl transform)
        {
            // Same flat-array walk as TransformManyPt2Global, each point going through
            // TransformSinglePt2Local; the length must again be a multiple of three.
            double[] p = new double[3];
            double[] newp = new double[points.Length];
            for (int i = 0; i < points.Length; i++)
            {
                p[0] = points[i]; i++;
                p[1] = points[i]; i++;
                p[2] = points[i];
                p = TransformSinglePt2Local(p, transform);
                newp[i - 2] = p[0];
                newp[i - 1] = p[1];
                newp[i] = p[2];
            }
            return newp;
        }
        /// <summary>
        /// Transforms point from the Global coordinate system to a local one using a particular transformation.
        /// </summary>
        /// <param name="point">The point to be transformed back in the Global coordinate system.</param>
        /// <param name="transform">The transformation to use.</param>
        /// <returns>The local point in a local coordinate system.</returns>
        public static double[] TransformSinglePt2Local(
            double[] point,
            TransformDbl transform)
        {
            // A null transform returns the same point array without copying.
            if (transform != null)
            {
                double[] XAxis = transform.BasisX;
                double[] YAxis = transform.BasisY;
                double[] ZAxis = transform.BasisZ;
                double[] Origin = transform.Origin;
                // Subtracts the origin and projects onto each basis vector by dot product, which
                // is the exact inverse of TransformSinglePt2Global only when the basis is
                // orthonormal; for other bases InverseTransform gives the inverse. With the
                // example frame from TransformSinglePt2Global, global (10,1,0) becomes (0,1,0)
                // after the shift and (1,0,0) after the projections.
                double x = point[0] - Origin[0];
                double y = point[1] - Origin[1];
                double z = point[2] - Origin[2];
                double _x = x * XAxis[0] + y * XAxis[1] + z * XAxis[2];
                double _y = x * YAxis[0] + y * YAxis[1] + z * YAxis[2];
                double _z = x * ZAxis[0] + y * ZAxis[1] + z * ZAxis[2];
                return new double[] { _x, _y, _z };
            }
            return point;
        }

        public static double[] TransformVector2Global(
            double[] vector,
            TransformDbl transform)
        {
            // Like TransformSinglePt2Global but without adding Origin, because directions are not
            // affected by translation.
            if (transform != null)
            {
                double pX = vector[0];
                double pY = vector[1];
                double pZ = vector[2];
                double[] XAxis = transform.BasisX;
                double[] YAxis = transform.BasisY;
                double[] ZAxis = transform.BasisZ;
                double x = pX * XAxis[0] + pY * YAxis[0] + pZ * ZAxis[0];
                double y = pX * XAxis[1] + pY * YAxis[1] + pZ * ZAxis[1];
                double z = pX * XAxis[2] + pY * YAxis[2] + pZ * ZAxis[2];
                return new double[] { x, y, z };
            }
            return vector;
        }

        public static double[] TransformVector2Local(
            double[] vector,
            TransformDbl transform)
        {
            if (transform != null)
            {
                double pX = vector[0];
                double pY = vector[1];
                double pZ = vector[2];
                double[] XAxis = transform.BasisX;
                double[] YAxis = transform.BasisY;
                double[] ZAxis = transform.BasisZ;
                // Projects onto each basis vector (multiplication by the transposed basis) and
                // ignores the origin; this undoes TransformVector2Global only for an orthonormal
                // basis.
                double x = pX * XAxis[0] + pY * XAxis[1] + pZ * XAxis[2];//transpose
                double y = pX * YAxis[0] + pY * YAxis[1] + pZ * YAxis[2];
                double z = pX * ZAxis[0] + pY * ZAxis[1] + pZ * ZAxis[2];
                return new double[] { x, y, z };
            }
            return vector;
        }

        public static double[] TransofrmManyPtFlat2Global(double[] points, double Ang)
        {
            // Rotates every point of a flat x,y,z array about the global Z axis by Ang radians
            // counterclockwise, leaving z as it is; the length must be a multiple of three. Ang =
            // pi/2 turns (1,0,5) into (0,1,5) up to rounding of cos(pi/2).
            double[] p = new double[3];
            double[] newp = new double[points.Length];
            double cosAng = Math.Cos(Ang);
            double sinAng = Math.Sin(Ang);
            for (int i = 0; i < points.Length; i++)
            {
                p[0] = points[i]; i++;
                p[1] = points[i]; i++;
                p[2] = points[i];
                double[] newp2;
                newp2 = new double[] { cosAng * p[0] - sinAng * p[1], sinAng * p[0] + cosAng * p[1], p[2] };
                newp[i - 2] = newp2[0];
                newp[i - 1] = newp2[1];
                newp[i] = newp2[2];
            }
            return newp;
        }
        public static double[] TransofrmManyPtFlat2Local(double[] points, double Ang)
        {
            double[] p = new double[3];
            double[] newp = new double[points.Length];
            // The sine terms have the opposite sign, a rotation by -Ang, so applying it after
            // TransofrmManyPtFlat2Global with the same angle restores the points up to rounding.
            double cosAng = Math.Cos(Ang);
            double sinAng = Math.Sin(Ang);
            for (int i = 0; i < points.Length; i++)
            {
                p[0] = points[i]; i++;
                p[1] = points[i]; i++;
                p[2] = points[i];
                double[] newp2;
                newp2 = new double[] { cosAng * p[0] + sinAng * p[1], -sinAng * p[0] + cosAng * p[1], p[2] };
                newp[i - 2] = newp2[0];
                newp[i - 1] = newp2[1];
                newp[i] = newp2[2];
            }
            return newp;
        }
        public static double[] TransofrmSinglePtFlat2Global(double[] point, double Ang)
        {
            // Single-point form of the counterclockwise rotation by Ang about Z; z is carried over
            // unchanged.
            double cosAng = Math.Cos(Ang);
            double sinAng = Math.Sin(Ang);
            return new double[] { cosAng * point[0] - sinAng * point[1], sinAng * point[0] + cosAng * point[1], point[2] };
        }
        public static double[] TransofrmSinglePtFlat2Local(double[] point, double Ang)
        {
            // Single-point rotation by -Ang about Z, the inverse of TransofrmSinglePtFlat2Global.
            double cosAng = Math.Cos(Ang);
            double sinAng = Math.Sin(Ang);
            return new double[] {cosAng * point[0] + sinAng * point[1], -sinAng * point[0] + cosAng * point[1], point[2] };
        }
        public static double[] RotateXY(double[] pt, double angle)
        {
            // Same formula as TransofrmSinglePtFlat2Local, so a positive angle turns the point
            // clockwise, and the returned z is always 0 whatever pt[2] was. Example: angle pi/2
            // turns (0,1,7) into (1,0,0).
            double cosAng = Math.Cos(angle);
            double sinAng = Math.Sin(angle);
            return new double[] { cosAng * pt[0] + sinAng * pt[1], -sinAng * pt[0] + cosAng * pt[1], 0 };
        }
        public static double[] RotateXY(double[] pt, double[] center, double angle)
        {
            double[] pt1, pt2;
            // The point is copied first so the caller's array is not shifted; the rotation then
            // happens about center in XY, and the result's z is 0 because RotateXY drops it and
            // only x and y are shifted back.
            pt1 = new double[] { pt[0], pt[1], pt[2] };
            pt1[0] -= center[0];
            pt1[1] -= center[1];
            pt2 = RotateXY(pt1, angle);
            pt2[0] += center[0];
            pt2[1] += center[1];
            return pt2;
        }
        public static string ConnectTwoString(string arg1, string arg2)
        {
            // Appends arg2 to arg1 by inserting at the end; String.Insert throws when either
            // argument is null.
            return arg1.Insert(arg1.Length, arg2);
        }
        public static string ConnectString(params string[] argWord)
        {          
          // Joins the arguments in order; at least one argument is required, since argWord[0] is
          // read unconditionally, and a null element throws inside ConnectTwoString.
          string retValue=  argWord[0];
          for (int i = 1; i < argWord.Length; i++)
          {
              retValue = ConnectTwoString(retValue, argWord[i]);
          }
          return retValue;
        }
        public static string NullToString(string argWord)
        {
            // Replaces null with the empty string and returns any other value as it is.
            if (argWord == null)
            {
                argWord = "";
            }
            return argWord;
        }
        public static double MinVal(params double[] val)
        {
            // Requires at least one value; an empty call throws on val[0]. Because comparisons
            // with NaN are false, a NaN in the first position is returned and a NaN later on is
            // skipped.
            double retValue = val[0];
            for (int i = 1; i < val.Length; i++)
            {
                retValue = MinValTwoVal(retValue, val[i]);
            }
            return retValue;    
        }
        private static double MinValTwoVal(double v1, double v2)
        {
            // Returns v1 when the two are equal or when the comparison involves NaN.
            return (v1 > v2) ? v2 :	v1;  
        }

        public static double MaxVal(params double[] val)
        {
            // Same walk as MinVal, keeping the larger value; an empty call throws and only a
            // leading NaN survives.
            double retValue = val[0];
            for (int i = 1; i < val.Length; i++)
            {
                retValue = MaxValTwoVal(retValue, val[i]);
            }
            return retValue;
        }
        private static double MaxValTwoVal(double v1, double v2)
        {
            // Returns v1 when the two are equal or when either is NaN.
            return (v1 < v2) ? v2 : v1;
        }
               
        public static double AngleAlpha(double[] P1, double[] P2)
        {
            // Measures the direction from P1 to P2 in the XY plane, in radians within [-pi, pi]; z
            // is ignored.
            double p0x = P2[0] - P1[0];
            double p0y = P2[1] - P1[1];
            double p0Len = Math.Sqrt(p0x * p0x + p0y * p0y);
            double alpha = 0;
            // Points that coincide in XY give 0.
            if (p0Len == 0) return alpha;
            if (p0x != 0)
            {
                // For a non-vertical direction alpha starts as the cosine of the angle, and the
                // next lines turn it into acos(cosine) through the identity atan(-c/sqrt(1-c*c)) +
                // pi/2, a value in [0, pi]. Example: P2 - P1 = (1,1) gives c = 0.707 and pi/4.
                alpha = p0x / p0Len;
                double len = Math.Sqrt(-alpha * alpha + 1);
                if (Math.Abs(len) > Epsilon)
                {
                    alpha = Math.Atan(-alpha / len) + 2 * Math.Atan(1);
                }
                else
                {
                    // When the sine is within Epsilon of zero the direction is taken as exactly
                    // along X: -pi for a clearly leftward direction, otherwise 0.
                    alpha = (p0x < -Epsilon) ? -Math.PI : 0;
                }
                // Directions pointing clearly downward get a negative sign, so (1,-1) gives -pi/4;
                // a y component within Epsilon of zero keeps the positive value.
                if (p0y < -Epsilon) alpha = -alpha;
            }
            else
            {
                // Exactly vertical directions: p0y/p0Len is then +1 or -1, so the branch ends at
                // plus or minus pi/2, e.g. (0,2) gives pi/2 and (0,-2) gives -pi/2.
                if (p0y != 0)
                {
                    alpha = p0y / p0Len; 
                    double len = Math.Sqrt(-alpha * alpha + 1);
                    if (Math.Abs(len) > Epsilon)
                    {
                        alpha = Math.Atan(-alpha / len);
                    }
                    else
                    {
                        alpha = Math.PI / 2 * p0y / Math.Abs(p0y);
                    }
                    if (p0x < -Epsilon) alpha = -alpha;
                }
            }
            return alpha;
        }

        public static double[] GetBoundaryBox(double[] section)
        {
            // Needs at least two points and a length that is an exact multiple of three; otherwise
            // null is returned. The result holds minX, minY, minZ, maxX, maxY, maxZ in that order.
            int sectionLen = section.Length / 3;
            if (sectionLen > 1 && sectionLen * 3 == section.Length)
            {
                double[] box = new double[6];
                if (section.Length > 0)
                {
                    // Both corners start at the first point, so every later comparison has a real
                    // value to compare against.
                    box[0] = section[0];
                    box[1] = section[1];
                    box[2] = section[2];
                    box[3] = box[0];
                    box[4] = box[1];
                    box[5] = box[2]; 
    
                    // The counter is advanced twice inside the body, so each pass reads one x, y,
                    // z triple. Example: points (0,5,1) and (2,-1,4) give {0,-1,1,2,5,4}.
                    for (int i = 0; i < section.Length; i++)
                    {
                        box[0] = (box[0] > section[i]) ? section[i] : box[0];
                        box[3] = (box[3] < section[i]) ? section[i] : box[3]; i++;
                        box[1] = (box[1] > section[i]) ? section[i] : box[1];
                        box[4] = (box[4] < section[i]) ? section[i] : box[4]; i++;
                        box[2] = (box[2] > section[i]) ? section[i] : box[2];
                        box[5] = (box[5] < section[i]) ? section[i] : box[5];
                    }
                return box;
                }
            }
            return null;
        }
        public static double Interpolate(double total_length, double distance, double StartValue, double EndValue)
        {            
            // Linear interpolation StartValue + (EndValue - StartValue) * distance / total_length;
            // distance is not clamped, so values beyond total_length extrapolate. Example: length
            // 10, distance 2.5, values 100 to 200 give 125; a non-positive length returns 0.
            if (total_length > 0)
            {
                double deltaV;
                double leftBound = StartValue;
                deltaV = (EndValue - leftBound) / total_length;
                return (deltaV * distance + leftBound);
            }
            return 0;
        }

        /// <summary>
        /// Функции прямой по двум точкам
        ///          (y2-y1)*(x-x1) - (x2-x1)*(y-y1) = 0
        /// Уравнение прямой вида A*x + B*y + C = 0
        /// Расстояние от точки до прямой l = abs(A*xta + B*yta + C)/sqrt(A^2+B^2)
        /// </summary>
        /// <param name="Pt1">Первая точка прямой</param>
        /// <param name="Pt2">Вторая точка прямой</param>
        /// <param name="Pt">Внешняя точка</param>
        /// <returns>Расстояние</returns>
        public static double GetDist2Line2D(double[] Pt1, double[] Pt2, double[] Pt)
        {
            // Works in XY only and measures to the infinite line through Pt1 and Pt2, not to the
            // segment; A multiplies y and B multiplies x, so the general branch is the line -y +
            // k*x + c = 0 with slope k and intercept c.
            double A, B, C;
            // A clearly non-vertical line uses its slope and intercept; an x run within Epsilon is
            // treated as the vertical line x = Pt1.x, whose distance is just the x difference.
            // Example: Pt1 (0,0), Pt2 (2,2), Pt (0,2) give |(-2)+0|/sqrt(2) = 1.414.
            if (Math.Abs(Pt1[0] - Pt2[0]) > Epsilon)
            {
                A = -1;
                B = (Pt2[1] - Pt1[1]) / (Pt2[0] - Pt1[0]);
                C = Pt1[1] - B * Pt1[0];
            }
            else
            {
                A = 0;
                B = 1;
                C = -Pt1[0];
            }
            double Dst = Math.Abs(A * Pt[1] + B * Pt[0] + C) / Math.Sqrt(A * A + B * B); 
            return Dst;
        }

        public static double[] NewPoint(double x, double y, double z)
        {
            // Packs three coordinates into a new three-element array; several methods use it to
            // build points and vectors.
            double[] NewPt = new double[3];      
            NewPt[0] = x;
            NewPt[1] = y;
            NewPt[2] = z;
            return NewPt;
        }

        /// <summary>
        /// Расположение произвольной точки относительно плоскости, закрепленной на 3 точках
        /// </summary>
        public static int OrientFreePtOnFace(double[] pt1Plane, double[] pt2Plane, double[] pt3Plane, double[] freePt)
        {
            // Classifies freePt against the plane through three points: 1 on the side the normal
            // points to, -1 on the other, 0 within Epsilon of the plane. Which side counts as
            // positive depends on the order of the three points, since CrossProductFace sets the
            // normal direction.
            int retvalue = 0;
            double[] normal = CrossProductFace(pt1Plane, pt2Plane, pt3Plane);
            double D = GetD(pt1Plane, normal);
            // Because CrossProductFace returns a unit normal, val is the signed distance to the
            // plane, so the Epsilon band is a true distance; three collinear points give a zero
            // normal and the answer 0 for every point.
            double val = normal[0] * freePt[0] + normal[1] * freePt[1] + normal[2] * freePt[2] + D;            
            if (val > 0 && Math.Abs(val) > Epsilon)
            {
                retvalue = 1;
            }
            else if (val < 0 && Math.Abs(val) > Epsilon)
            {
                retvalue = -1;
            }
            else
            {
                retvalue = 0;
            }
            return retvalue;
        }

        /// <summary>
        /// Точка пересечения 2-ух линий в 2-мерном пространстве.
        /// </summary>
        /// <param name="P11Line">Начальная точка первой линии</param>
        /// <param name="P12Line">Конечная точка первой линии</param>
        /// <param name="P21Line">Начальная точка второй линии</param>
        /// <param name="P22Line">Конечная точка второй линии</param>
        /// <param name="CheckCommon">Флаг принадлежности нашей точки пересечения обоим линиям</param>        
        /// <param name="PtCross">Out Точка пересечения</param>
        /// <returns>True - если точка пересечения найдено, и она удовлетворяет CheckCommon, False - в остальных случаях </returns>
        public static bool PointCorssLine2D(double[] P11Line, double[] P12Line, double[] P21Line, double[] P22Line, bool CheckCommon, out double[] PtCross)
        {
            // Applies the single CheckCommon flag to both segments.
            return PointCorssLine2D(P11Line, P12Line, P21Line, P22Line, CheckCommon, CheckCommon, out PtCross);
        }
        public static bool PointCorssLine2D(double[] P11Line, double[] P12Line, double[] P21Line, double[] P22Line, bool CheckCommonLine1, bool CheckCommonLine2, out double[] PtCross)
        {
            //определяем направляющий вектор первой линии
            double[] p0 = SubXYZ(P12Line, P11Line);
            //определяем направляющий вектор второй линии
            double[] p1 = SubXYZ(P22Line, P21Line);
            //нормализация векторов
            p0 = UnitVector(p0);
            // Directions are normalised only for the parallel test; a zero-length segment yields
            // (0,0,0), whose dot product is 0, so it is not rejected here.
            p1 = UnitVector(p1);            
            PtCross = new double[3];
            // Parallel or anti-parallel directions (|cos| within Epsilon of 1) return false;
            // PtCross has already been set to a zero array because an out parameter must be
            // assigned.
            if (Math.Abs(Math.Abs(DotProduct(p0, p1)) - 1.0) < Epsilon)
            {
                return false;
            }
            // Each line is reduced to slope and intercept by GetParamLine; the pair (0,0) stands
            // for either a near-vertical line or a horizontal line on y = 0, and the branches
            // below separate the two by looking at the direction vector.
            double[] prLin1 = GetParamLine(P11Line, P12Line);
            double[] prLin2 = GetParamLine(P21Line, P22Line);
            double pointX = 0;
            double pointY = 0;
            // General case of two lines y = k1*x + c1 and y = k2*x + c2, meeting at x = (c2 -
            // c1)/(k1 - k2). Example: y = x + 1 and y = -x + 3 meet at x = 1, y = 2.
            if ((prLin1[0] != 0 || prLin1[1] != 0) && (prLin2[0] != 0 || prLin2[1] != 0))
            {
                pointX = (prLin2[1] - prLin1[1]) / (prLin1[0] - prLin2[0]);
                pointY = prLin1[0] * pointX + prLin1[1];
            }
            else
            {
                //являются осями координат
                if (prLin1[0] == 0 && prLin1[1] == 0 && prLin2[0] == 0 && prLin2[1] == 0)
                {
                    //проверяем есть-ли компонента вектора линии 1 по Х
                    if (Math.Abs(Math.Abs(p0[0]) - 1.0) < Epsilon)
                    {
                        pointX = P21Line[0];
                        pointY = P11Line[1];
                    }
                    else
                    {
                        pointX = P11Line[0];
                        pointY = P21Line[1];
                    }

                }
                else if (prLin1[0] == 0 && prLin1[1] == 0)
                {
                    //отрезок параллелен оси Ох
                    if (Math.Abs(Math.Abs(p0[0]) - 1.0) < Epsilon)
                    {
                        pointY = P11Line[1];
                        if (prLin2[0] != 0)
                        {
                            pointX = (pointY - prLin2[1]) / prLin2[0];
                        }
                    }
                    else
                    {
                        pointX = P11Line[0];
                        pointY = prLin2[0] * pointX + prLin2[1];
                    }
                }
                else
                {
                    //отрезок Ol параллелен оси Ох
                    if (Math.Abs(Math.Abs(p1[0]) - 1.0) < Epsilon)
                    {
                        pointY = P21Line[1];
                        if (prLin1[0] != 0)
                        {
                            pointX = (pointY - prLin1[1]) / prLin1[0];
                        }
                    }
                    else
                    {
                        pointX = P21Line[0];
                        pointY = prLin1[0] * pointX + prLin1[1];
                    }
                }                
            }
            // Only x and y are solved; z is copied from the first line's start.
            PtCross[0] = pointX;
            PtCross[1] = pointY;
            PtCross[2] = P11Line[2];
            // The membership tests use PointOnLine, which compares all three coordinates within
            // Epsilon, so a segment checked here has to lie at the z of P11Line for the result to
            // be true.
            if (CheckCommonLine1)
            {
                if (!PointOnLine(P11Line, P12Line, PtCross))
                {
                    return false;
                }
            }
            if (CheckCommonLine2)
            {
                if (!PointOnLine(P21Line, P22Line, PtCross))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Точка пересечения 2-ух линий в 3-мерном пространстве.
        /// Так-же проверяется, принадлежит-ли точка пересечения обоим линиям CheckCommon = True
        /// </summary>
        /// <param name="P11Line">Начальная точка первой линии</param>
        /// <param name="P12Line">Конечная точка первой линии</param>
        /// <param name="P21Line">Начальная точка второй линии</param>
        /// <param name="P22Line">Конечная точка второй линии</param>
        /// <param name="CheckCommon">Флаг принадлежности нашей точки пересечения обоим линиям</param>        
        /// <param name="PtCross">Out Точка пересечения</param>
        /// <returns>True - если точка пересечения найдено, и она удовлетворяет CheckCommon, False - в остальных случаях </returns>
        public static bool PointCorssLine3D(double[] P11Line, double[] P12Line, double[] P21Line, double[] P22Line, bool CheckCommon, out double[] PtCross)
        {
            // Finds the nearest points of the two segments in 3D and returns their midpoint, which
            // is the intersection when the segments really meet; PtCross is allocated first so it
            // is set even when false is returned.
            PtCross = new double[3];
            double[] p0 = SubXYZ(P12Line, P11Line);
            double[] p1 = SubXYZ(P22Line, P21Line);
            //нормализация векторов
            p0 = UnitVector(p0);
            p1 = UnitVector(p1);
            // Same parallel test as the 2D version; parallel or anti-parallel segments return
            // false.
            if (Math.Abs(Math.Abs(DotProduct(p0, p1)) - 1.0) < Epsilon)
            {
                return false;
            }
            double params_ux = P12Line[0] - P11Line[0];
            double params_uy = P12Line[1] - P11Line[1];
            double params_uz = P12Line[2] - P11Line[2];
            double params_vx = P22Line[0] - P21Line[0];
            double params_vy = P22Line[1] - P21Line[1];
            double params_vz = P22Line[2] - P21Line[2];
            // With u and v the segment directions and w running from the start of segment 2 to the
            // start of segment 1, the dot products a, b, c, d, e below give the closest-point
            // parameters s = (b*e - c*d)/D on segment 1 and t = (a*e - b*d)/D on segment 2, with D
            // = a*c - b*b.
            double params_wx = P11Line[0] - P21Line[0];
            double params_wy = P11Line[1] - P21Line[1];
            double params_wz = P11Line[2] - P21Line[2];
            double params_a = params_ux * params_ux + params_uy * params_uy + params_uz * params_uz;                 // always >= 0
            double params_b = params_ux * params_vx + params_uy * params_vy + params_uz * params_vz;
            double params_c = params_vx * params_vx + params_vy * params_vy + params_vz * params_vz;                 // always >= 0
            double params_d = params_ux * params_wx + params_uy * params_wy + params_uz * params_wz;
            double params_e = params_vx * params_wx + params_vy * params_wy + params_vz * params_wz;
            double params_D = params_a * params_c - params_b * params_b;        // always >= 0
            double params_DD = params_D;
            double params_EE = params_D;
            double params_sc = 0;
            double params_sN = 0;
            double params_tc = 0;
            double params_tN = 0;
            // compute the line parameters of the two closest points
            if (params_D == 0) // the lines are almost parallel
            {
                params_sN = 0.0;        // force using point P0 on segment S1
                params_DD = 1;          // to prevent division by zero later
                params_tN = params_e;
                params_EE = params_c;
            }
            else
            {
                params_sN = params_b * params_e - params_c * params_d;
                params_tN = params_a * params_e - params_b * params_d;
                if (params_sN < 0)        // sc < 0 => the s=0 edge is visible
                {
                    params_sN = 0.0;
                    params_tN = params_e;
                    params_EE = params_c;
                }
                else if (params_sN > params_DD) // sc > 1 => the s = 1 edge is visible
                {
                    params_sN = params_DD;
                    params_tN = params_e + params_b;
                    params_EE = params_c;
                }
            }
            // A zero numerator becomes an exact 0 parameter without dividing, which avoids 0/0
            // when the denominator is zero too.
            if (params_sN == 0)
            {
                params_sc = 0.0;
            }
            else
            {
                params_sc = params_sN / params_DD;
            }
            if (params_tN == 0)
            {
                params_tc = 0.0;
            }
            else
            {
                params_tc = params_tN / params_EE;
            }
            // Averages the closest point on each line. Example: (0,0,0)-(2,0,0) and
            // (1,-1,1)-(1,1,1) give s = t = 0.5, closest points (1,0,0) and (1,0,1), result
            // (1,0,0.5); with CheckCommon the method returns false, because that point is 0.5 away
            // from segment 1 in z.
            PtCross[0] = P11Line[0] + params_sc * params_ux;
            PtCross[1] = P11Line[1] + params_sc * params_uy;
            PtCross[2] = P11Line[2] + params_sc * params_uz;
            PtCross[0] += (P21Line[0] + params_tc * params_vx);
            PtCross[1] += (P21Line[1] + params_tc * params_vy);
            PtCross[2] += (P21Line[2] + params_tc * params_vz);
            PtCross[0] *= 0.5;
            PtCross[1] *= 0.5;
            PtCross[2] *= 0.5;
            if (CheckCommon)
            {
                if (!PointOnLine(P11Line, P12Line, PtCross) || !PointOnLine(P21Line, P22Line, PtCross))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Лежит-ли точка на отрезке
        /// </summary>
        /// <param name="pt1Line">Первая точка отрезка</param>
        /// <param name="pt2Line">Вторая точка отрезка</param>
        /// <param name="Pt">Точка, принадлежность которой необходимо определить</param>
        /// <returns></returns>
        public static bool PointOnLine(double[] pt1Line, double[] pt2Line, double[] Pt)
        {            
            // Ratio stays -1 when the segment is shorter than Epsilon along every axis, and -1
            // fails the range test below, so a degenerate segment contains no point at all, not
            // even its own end.
            double Ratio = -1;
            double[] vl = SubXYZ(pt2Line, pt1Line);
            // The position along the segment is read from the first axis with a clear extent (x,
            // then y, then z); the other coordinates are checked afterwards.
            if (Math.Abs(vl[0]) > Epsilon)
            {
                Ratio = (Pt[0] - pt1Line[0]) / vl[0];
            }
            else if (Math.Abs(vl[1]) > Epsilon)
            {
                Ratio = (Pt[1] - pt1Line[1]) / vl[1];
            }
            else if (Math.Abs(vl[2]) > Epsilon)
            {
                Ratio = (Pt[2] - pt1Line[2]) / vl[2];
            }
            // Ratios within 0.00001 outside [0, 1] are accepted and then clamped to the nearest
            // end.
            if ((Ratio > 0 || Math.Abs(Ratio) < 0.00001) && (Ratio < 1 || 
                Math.Abs(Ratio - 1) < 0.00001))
            {
                if (Ratio < 0) Ratio = 0;
                if (Ratio > 1) Ratio = 1;
                // The point at that ratio along the segment is rebuilt and compared with Pt axis
                // by axis, which rejects points off the line. Example: (0,0,0)-(10,0,0) with Pt
                // (4,0.003,0) gives ratio 0.4, rebuilt (4,0,0), within Epsilon, true; Pt (4,1,0)
                // gives false.
                vl[0] = pt1Line[0] + Ratio * vl[0];
                vl[1] = pt1Line[1] + Ratio * vl[1];
                vl[2] = pt1Line[2] + Ratio * vl[2];
                return CheckTheSamePoint(vl, Pt);
            }            
            return false;
        }
        /// <summary>
        /// Лежит-ли точка на линии
        /// </summary>
        /// <param name="pt1Line">Первая точка линии</param>
        /// <param name="pt2Line">Вторая точка линии</param>
        /// <param name="Pt">Точка, принадлежность которой необходимо определить</param>
        /// <param name="CheckCommon">
        /// Находится-ли точка на участке опорной линии, если True
        /// просчитывает линию, навправляющий вектор которой вычисляется на основании 2-ух точек
        /// </param>
        /// <returns></returns>
        public static bool PointOnLine(double[] pt1Line, double[] pt2Line, double[] Pt, bool CheckCommon)
        {
            // With CheckCommon false the test is against the infinite line and the ratio is not
            // clamped; for a segment shorter than Epsilon on all axes SubXYZ returns (0,0,0), so
            // the rebuilt point equals pt1Line and only a Pt at pt1Line passes.
            double Ratio = -1;
            double[] vl = SubXYZ(pt2Line, pt1Line);
            if (Math.Abs(vl[0]) > Epsilon)
            {
                Ratio = (Pt[0] - pt1Line[0]) / vl[0];
            }
            else if (Math.Abs(vl[1]) > Epsilon)
            {
                Ratio = (Pt[1] - pt1Line[1]) / vl[1];
            }
            else if (Math.Abs(vl[2]) > Epsilon)
            {
                Ratio = (Pt[2] - pt1Line[2]) / vl[2];
            }
            // With CheckCommon true this matches the three-argument overload, except that the
            // ratio is not clamped into [0, 1] before the point is rebuilt.
            if (((Ratio > 0 || Math.Abs(Ratio) < 0.00001) && (Ratio < 1 || 
                Math.Abs(Ratio - 1) < 0.00001)) || !CheckCommon)
            {
                vl[0] = pt1Line[0] + Ratio * vl[0];
                vl[1] = pt1Line[1] + Ratio * vl[1];
                vl[2] = pt1Line[2] + Ratio * vl[2];
                return CheckTheSamePoint(vl, Pt);
            }
            return false;
        }

        public static double DotProduct(double[] Vers1, double[] Vers2)
        {
            // Uses only the first three components of each array.
            return Vers1[0] * Vers2[0] + Vers1[1] * Vers2[1] + Vers1[2] * Vers2[2];
        }
        public static bool PerpendicularVectors(double[] vector1, double[] vector2)
        {
            // Both vectors are normalised first, so the test is on the cosine: |cos| below 0.005
            // means within about 0.29 degrees of a right angle. A zero vector normalises to
            // (0,0,0) and therefore counts as perpendicular to anything.
            double[] v1 = UnitVector(vector1);
            double[] v2 = UnitVector(vector2);
            return Math.Abs(DotProduct(v1, v2)) < Epsilon;
        }

        public static double[] CrossProduct(double[] vector1, double[] vector2)
        {
            // Right-handed cross product, same values as MultiplyVector(double[], double[]).
            double X = vector1[1] * vector2[2] - vector2[1] * vector1[2];
            double Y = vector2[0] * vector1[2] - vector1[0] * vector2[2];
            double Z = vector1[0] * vector2[1] - vector2[0] * vector1[1];
            return new double[] { X, Y, Z };
        }

        public static double[] CrossProductFace(double[] pt1Plane, double[] pt2Plane, double[] pt3Plane)
        {
            // Normal of the plane through three points as (p2 - p1) x (p2 - p3), normalised.
            // Example: (0,0,0), (1,0,0), (1,1,0), counterclockwise seen from +Z, give (0,0,-1);
            // collinear points give (0,0,0).
            double[] dist21 = SubXYZ(pt2Plane, pt1Plane);
            double[] dist23 = SubXYZ(pt2Plane, pt3Plane);
            double[] crossProd = CrossProduct(dist21, dist23);
            return UnitVector(crossProd);
        }

        public static double GetD(double[] ptPlane, double[] normal)
        {            
            // D = -(P0 . n), so n . X + D is zero for every point X on the plane and, for a unit
            // normal, equals the signed distance of X from it.
            return -DotProduct(ptPlane, normal);

        }
        /// <summary>
        /// Вычисление точки пересечения отрезка с произвольной плоскостью, закрепленной на 3-х точках
        /// </summary>
        /// <param name="pt1Plane"> 3D точка на плоскости 1</param>
        /// <param name="pt2Plane"> 3D точка на плоскости 2</param>
        /// <param name="pt3Plane"> 3D точка на плоскости 3</param>
        /// <param name="pt1Line">3D точка на линии 1</param>
        /// <param name="pt2Line">3D точка на линии 2</param>
        /// <returns>Точка пересечения ОТРЕЗКА с плоскостью, па параметрам в пространстве</returns>
        public static double[] PointCrossFlat(double[] pt1Plane, double[] pt2Plane, double[] pt3Plane, double[] pt1Line, double[] pt2Line)
        {
            // Intersects the infinite line through pt1Line and pt2Line with the plane through the
            // three plane points; the result is not restricted to lie between the two line points.
            double[] normal = CrossProductFace(pt1Plane, pt2Plane, pt3Plane);
            double D = GetD(pt1Plane, normal);
            double[] U = SubXYZ(pt2Line, pt1Line);
            // tmp is the rate at which the plane expression changes along U; it is zero when the
            // line is parallel to the plane, and also when the three plane points are collinear
            // and the normal is zero.
            double tmp = DotProduct(normal, U);
            double UKoef;
            double[] UOut;
            double[] retValue;
            if (tmp != 0)
            {
                // n . pt2Line + D is the plane value at pt2Line, so dividing by tmp gives how many
                // U steps to go back from pt2Line to reach the plane. Example: plane z = 0, line
                // (0,0,1) to (0,0,3): U = (0,0,2), UKoef = 3/2, and pt2Line minus (0,0,3) is
                // (0,0,0).
                UKoef = (DotProduct(normal, pt2Line) + D) / (tmp);
                UOut = MultiplyVector(U, UKoef);
                retValue = new double[3];
                retValue[0] = pt2Line[0] - UOut[0];
                retValue[1] = pt2Line[1] - UOut[1];
                retValue[2] = pt2Line[2] - UOut[2];
                return retValue;
            }
            // A parallel line returns (0,0,0), the same value a real intersection at the origin
            // would produce.
            return new double[3];
        }
        public static double[] PointCrossFlat(double[] origin, double[] Normal, double[] pt1Line, double[] pt2Line)
        {
            // Same computation with the plane given directly by a point and a normal; the normal
            // need not be unit length, since its scale cancels in UKoef.
            double D = GetD(origin, Normal);
            double[] U = SubXYZ(pt2Line, pt1Line);
            double tmp = DotProduct(Normal, U);
            double UKoef;
            double[] UOut;
            double[] retValue;
            if (tmp != 0)
            {
                UKoef = (DotProduct(Normal, pt2Line) + D) / (tmp);
                UOut = MultiplyVector(U, UKoef);
                retValue = new double[3];
                retValue[0] = pt2Line[0] - UOut[0];
                retValue[1] = pt2Line[1] - UOut[1];
                retValue[2] = pt2Line[2] - UOut[2];
                return retValue;
            }
            return new double[3];
        }
        
        /// <summary>
        /// Проверка совпадения 2-ух точек
        /// </summary>
        /// <param name="pt1">Первая точка</param>
        /// <param name="pt2">Вторая точка</param>
        /// <returns></returns>
        public static bool CheckTheSamePoint(double[] pt1, double[] pt2)
        {
            // Compares each axis separately against Epsilon, a box test rather than a distance:
            // (0,0,0) and (0.004,0.004,0.004) match though they are about 0.0069 apart.
            if (Math.Abs(pt1[0] - pt2[0]) < Epsilon && Math.Abs(pt1[1] - pt2[1]) < Epsilon
                && Math.Abs(pt1[2] - pt2[2]) < Epsilon)
            {
                return true;
            }
            return false;             
        }
        /// <summary>
        /// Расположение точки слева, справа от линии в XY-плоскости.
        /// 1 - слева от линии в XY плоскости 
        /// -1- справа от линии в XY плоскости      
        /// 0 - на линии  
        /// для текущей линни 1-верхнее положение координаты Y > 0, -1-верхнее Y < 0
        /// </summary>
        /// <param name="pt1Line">Первая точка линии</param>
        /// <param name="pt2Line">Последняя точка линии</param>
        /// <param name="Pt">Точка, положение которой необходимо определить</param>
        /// <returns></returns>
        public static int InSideLineXY(double[] pt1Line, double[] pt2Line, double[] Pt)
        {
            // Rotates Pt around pt1Line by minus the line's direction angle so the line lies along
            // +X; the sign of the rotated y then gives the side: 1 for left, -1 for right, 0
            // within Epsilon of the infinite line. Example: line (0,0)-(1,0), Pt (0.5,2) gives 1
            // and Pt (0.5,-2) gives -1.
            double ang0 = AngleAlpha(pt1Line, pt2Line);
            double[] p1 = new double[3];            
            double[] tmpPt = new double[] { Pt[0] - pt1Line[0], Pt[1] - pt1Line[1], pt1Line[2] };
            ang0 = -ang0;
            double CosAng = Math.Cos(ang0);
            double SinAng = Math.Sin(ang0);
            // Only p1[1] is used afterwards; it equals the signed perpendicular distance from the
            // line in XY, since rotation keeps lengths.
            p1[0] = CosAng * tmpPt[0] - SinAng * tmpPt[1];
            p1[1] = SinAng * tmpPt[0] + CosAng * tmpPt[1];
            p1[2] = Pt[2];
            if (Math.Abs(p1[1]) < Epsilon)
            {
                return 0;// лежит на линии
            }
            else
            {
                if (p1[1] < 0)
                {
                    return -1;
                }
                else
                {
                    return 1;
                }
            }
        }
        /// <summary>
        /// Находится-ли данная точка внутри объекта в XY-плоскости .Прямая, проходящая через данную точку , делится объектом на четное число частей .
        /// </summary>
        /// <param name="Object">Координаты 2D объектов в XY-плоскости (x1,y1,z1,…..) последные указывать не надо.</param>        
        /// <param name="InsrtPt">Точка, принадлежность которой необходимо определить</param>
        /// <returns>True -точка внутри полигональной секции, False - точка вне полигональной секции </returns>
        public static bool InsideObjectXY(double[] Object, double[] InsrtPt)
        {           
            // Point-in-polygon test in XY: a horizontal line through InsrtPt is intersected with
            // each edge, and for every crossing the test point's side of that edge is counted as
            // left or right. On a simple closed polygon the crossings alternate between upward and
            // downward edges, so a point outside ends with equal counts and a point inside with
            // different counts.
            double[] tmp1 = new double[3];
            double[] tmp2 = new double[3];
            double[] p = new double[3];
            // Two points at x = 0 and x = 1 with the test point's y and z define the horizontal
            // line; only their direction and height matter.
            double[] PointExReal = new double[] { 1, InsrtPt[1], InsrtPt[2] }; //проверка на касание
            double[] PointEx = new double[] { 0, InsrtPt[1], InsrtPt[2] }; 
            int left = 0;
            int right = 0;
            int lastIndex = -1;
            double temp;
            for (int i = 0; i < Object.Length / 3; i++)
            {
                // The last vertex is joined back to the first, so the closing vertex must not be
                // repeated in Object.
                int j = (i == ((Object.Length / 3) - 1)) ? 0 : i + 1;
                tmp1[0] = Object[i * 3]; 
                tmp1[1] = Object[i * 3 + 1];
                tmp1[2] = Object[i * 3 + 2];
                tmp2[0] = Object[j * 3]; 
                tmp2[1] = Object[j * 3 + 1];
                tmp2[2] = Object[j * 3 + 2];
                // Both edge ends take the test point's z, because PointCorssLine2D copies z from
                // the edge start and PointOnLine compares z; this keeps the 3D checks in the test
                // point's plane.
                tmp1[2] = InsrtPt[2];
                tmp2[2] = InsrtPt[2];
                // Edges shorter than Epsilon are skipped.
                if (GetLength(tmp1, tmp2) > Epsilon)
                {
                    // The line is intersected without segment checks; a horizontal edge is
                    // parallel and returns false, and the else branch then only checks whether the
                    // test point lies on that edge.
                    if (PointCorssLine2D(tmp1, tmp2, PointEx, PointExReal, false, out p))//сразу обрезаем Пересечение с прямой на участке
                    {
                        // The crossing must lie on the edge. lastIndex is set to i + 1 after a
                        // counted edge, so when the next edge meets the line at their shared
                        // vertex, CheckPointInLine decides whether that vertex is counted again.
                        if (PointOnLine(tmp1, tmp2, p) && ((lastIndex != i) || (lastIndex == i &&
                            CheckPointInLine(lastIndex, Object, PointEx, PointExReal, p))))                                                                                                                        
                        {
                            switch (InSideLineXY(tmp1, tmp2, InsrtPt))
                            {
                                case -1:
                                    right++;
                                    break;
                                case 1:
                                    left++;
                                    break;
                                // A test point within Epsilon of a crossed edge's line is treated
                                // as inside.
                                case 0:
                                    return true;                    
                            }
                            lastIndex = i + 1;
                        }
                    }                   
                    else if (PointOnLine(tmp1, tmp2, InsrtPt))
                    {
                        return true;
                    }
                }
            }
            // An odd total means one crossing was left unmatched, for instance a vertex counted
            // once; one is taken off the larger count. Example: left 2, right 1 becomes left 1,
            // right 1, so the point is outside.
            temp = (left + right) / 2.0;
            if (temp != (int)temp)
            {
                if (left > right) left--;
                if (left < right) right--;
            }
            
            if (right != left)
            {
                return true;
            }
            return false;
        }

        private static bool CheckPointInLine(int lastIndx, double[] Object, double[] pt1Line, double[] pt2Line, double[] PtCorss)
        {
            // Returns true (count this crossing) unless the crossing sits on vertex lastIndx and
            // the polygon passes through the horizontal line there.
            double[] vlEnd = new double[3];
            vlEnd[0] = Object[lastIndx * 3];
            vlEnd[1] = Object[lastIndx * 3 + 1];
            vlEnd[2] = Object[lastIndx * 3 + 2];
            // Only a crossing at that vertex needs the check; any other crossing is counted.
            if (CheckTheSamePoint(vlEnd, PtCorss))
            {
                int startInx = lastIndx - 1;
                int endInx = lastIndx + 1;
                // Neighbour indices wrap around the closed polygon.
                if (startInx < 0) startInx = Object.Length / 3 - 1;
                if (endInx == Object.Length / 3) endInx = 0;
                double[] vlStart = new double[3];
                double[] vlSectEnd = new double[3];                
                vlStart[0] = Object[startInx * 3]; 
                vlStart[1] = Object[startInx * 3 + 1];
                vlStart[2] = Object[startInx * 3 + 2];                               
                vlSectEnd[0] = Object[endInx * 3]; 
                vlSectEnd[1] = Object[endInx * 3 + 1];
                vlSectEnd[2] = Object[endInx * 3 + 2];
                // Both neighbours are classified against the horizontal line: 1 above, -1 below, 0
                // on it. Different sides mean the polygon crosses at the vertex, already counted
                // on the previous edge, so false; the same side means it only touches.
                int Side1 = InSideLineXY(pt1Line, pt2Line, vlStart);//выясняем положение участка
                int Side2 = InSideLineXY(pt1Line, pt2Line, vlSectEnd);
                if (Side1 != Side2)
                {
                    return false;
                }                
                return true;
            }
            return true;
        }

        public static bool OrientSection(double[] Object)
        {
            // Needs at least three points (nine values); shorter input returns false.
            if (Object.Length >= 9)
            {
                double[] ptVL = Object.get_Item(0);
                double[] ptVR = Object.get_Item(1);
                // Direction of the first edge plus pi/2, the left-hand normal of that edge.
                double Ang = AngleAlpha(ptVL, ptVR) + Math.PI / 2.0f;
                // A probe point is placed 2*Epsilon (0.01 by default) from the midpoint of the
                // first edge along that left normal.
                double[] ptInsert1 = NewPoint(2 * Epsilon, 0, 0);//сдвиг
                double[] ptInsert = NewPoint(ptVL[0] + (ptVR[0] - ptVL[0]) / 2,
                                    ptVL[1] + (ptVR[1] - ptVL[1]) / 2, ptVL[2] + (ptVR[2] - ptVL[2]) / 2);
                double CosAng = Math.Cos(Ang);
                double SinAng = Math.Sin(Ang);
                ptInsert[0] += (CosAng * ptInsert1[0] - SinAng * ptInsert1[1]);
                ptInsert[1] += (SinAng * ptInsert1[0] + CosAng * ptInsert1[1]);
                //проверяем находится-ли наша точка в полигональном объекте
                if (InsideObjectXY(Object, ptInsert))
                {
                    // The probe falling inside means, for a simple polygon, that the interior lies
                    // left of the first edge (counterclockwise traversal), giving false; a probe
                    // outside gives true, the clockwise case.
                    return false;
                }
                return true;
            }
            return false;

        }
        /// <summary>
        /// Определяет направление обхода полилинии в XY-плоскости.
        /// Для этого берется самая верхняя точка (из нескольких самых верхних - самая правая)
        /// и знак векторного произведения векторов от предыдущей точки к ней и от нее к следующей.
        /// </summary>
        /// <param name="polyline">Координаты точек регулярной секции</param>
        /// <returns>1 - против часовой стрелки;
        /// -1 - по часовой стрелке;
        /// 0 - ошибка
        /// </returns>
        public static int OrientationXY(double[] polyline)    
        {
            // Finds the highest vertex (ties within Epsilon in y go to the larger x) and takes the
            // z of the cross product of the edge arriving at it and the edge leaving it: positive
            // means counterclockwise, negative clockwise. For a simple polygon the turn at such an
            // extreme vertex follows the direction of the whole traversal.
            int count = polyline.Length / 3;  
            int index = 0;
            double[] tmp = polyline.get_Item(index);

            for (int k = 1; k < count; k++)
            {
                double[] next_pnt = polyline.get_Item(k);
                bool isClx = IsEqual(tmp[1], next_pnt[1]);
                // A strictly greater y always wins, even by less than Epsilon.
                if ((isClx && tmp[0] < next_pnt[0]) || tmp[1] < next_pnt[1])
                {
                    index = k;
                    // NewPoint copies the first three values, so tmp is a separate three-element
                    // array.
                    tmp = NewPoint(next_pnt);
                }
            }

            // Neighbours wrap around, the last vertex being joined to the first.
            int next_index = (index < count - 1) ? index + 1 : 0;
            int last_index = (index > 0) ? index - 1 : count - 1;
            double[] vec1 = SubXYZ(tmp, polyline.get_Item(last_index));
            double[] vec2 = SubXYZ(polyline.get_Item(next_index), tmp);

            // Example: square (0,0),(1,0),(1,1),(0,1) selects (1,1); incoming (0,1,0), outgoing
            // (-1,0,0), z = 0*0 - 1*(-1) = 1, so the result is 1.
            double z_at_crossProd = vec1[0] * vec2[1] - vec1[1] * vec2[0];
            // A near-zero cross product (neighbours in line with the top vertex, or repeated
            // points) returns 0; the value is not normalised, so short edges fall into this band
            // sooner.
            if (IsZero(z_at_crossProd))//нулевая секция
            { return 0; }
            return Math.Sign(z_at_crossProd);
        }

        /// <summary>
        /// Вычисление относительного расстояния точки Pt от pt1Line к pt2Line.
        /// </summary>
        /// <param name="pt1Line">Первая точка линии</param>
        /// <param name="pt2Line">Последняя точка линии</param>
        /// <param name="Pt">Точка, относительное расстояние которой эсобходимо определить.</param>
        /// <returns></returns>
        public static double LineRelativeRatio(double[] pt1Line, double[] pt2Line, double[] Pt)
        {
            double LineLen, temp;
            // Reads the distance along the first axis with extent above Epsilon (x, then y, else
            // z) and divides by the segment's extent on that axis; absolute values are used, so
            // the result is never negative and the other coordinates are ignored. Example:
            // (0,0,0)-(10,0,0) with Pt (4,5,0) gives 0.4, and Pt (-2,0,0) gives 0.2.
            if (Math.Abs(pt1Line[0] - pt2Line[0]) > Epsilon)
            {
                LineLen = Math.Abs(pt1Line[0] - pt2Line[0]);
                temp = Math.Abs(pt1Line[0] - Pt[0]);
            }
            else
            {
                if (Math.Abs(pt1Line[1] - pt2Line[1]) > Epsilon)
                {
                    LineLen = Math.Abs(pt1Line[1] - pt2Line[1]);
                    temp = Math.Abs(pt1Line[1] - Pt[1]);
                }
                else
                {
                    LineLen = Math.Abs(pt1Line[2] - pt2Line[2]);
                    temp = Math.Abs(pt1Line[2] - Pt[2]);
                }                
            }

            // A segment with no extent on any axis returns 0.
            if (LineLen != 0)
            {
                return temp / LineLen;
            }
            return 0;
        }

        /// <summary>
        /// Вычисление положения точки относительно двух крайних точек при ее коэффициенте на отрезке 
        /// </summary>
        /// <param name="pt1Line">Первая точка линии</param>
        /// <param name="pt2Line">Последняя точка линии</param>
        /// <param name="ratio">Коэффициент относительно pt1Line</param>
        /// <returns></returns>
        public static double[] RelativeRatioLine(double[] pt1Line, double[] pt2Line, double ratio)
        {
            double[] retPt = new double[3];
            // Linear interpolation pt1Line + (pt2Line - pt1Line) * ratio; ratio is not clamped, so
            // 0.25 on (0,0,0)-(10,0,0) gives (2.5,0,0) and 2 gives (20,0,0).
            retPt[0] = pt1Line[0] + (pt2Line[0] - pt1Line[0]) * ratio;
            retPt[1] = pt1Line[1] + (pt2Line[1] - pt1Line[1]) * ratio;
            retPt[2] = pt1Line[2] + (pt2Line[2] - pt1Line[2]) * ratio;
            return retPt;
        }      

        /// <summary>
        /// Расположение точки относительно плоскости
        /// </summary>        
        /// <param name="n">3-D нормаль к плоскости</param>
        /// <param name="D">D определяется подобным образом: d = -(n*P0), где n – 3D нормаль к плоскости, P0 – известная точка на плоскости.</param>
        /// <param name="P">Точка которую надо проверить</param>
        /// <returns> -1, 0, 1</returns>
        public static double GetOrientPt(double[] n, double D, double[] P)
        {
            // The plane value n . P + D is compared with Epsilon; it is a distance only when n has
            // unit length, otherwise the tolerance band scales with the normal's length. The
            // result type is double although only -1, 0 and 1 are returned.
            double res = n[0] * P[0] + n[1] * P[1] + n[2] * P[2] + D;
            if (res > 0 && Math.Abs(res) > Epsilon)
                return 1;
            if (res < 0 && Math.Abs(res) > Epsilon)
                return -1;
            return 0;
        }
        /// <summary>
        /// Вычисление геометрических характеристик полигонального сечения.
        /// </summary>
        /// <param name="P1">Координаты 2D объектов в XY плоскости (х_1,у_1,х_2,у_2,...) последние указывать не надо.</param>
        /// <param name="Ac">Площадь сечения.</param>
        /// <param name="Sy">Статический момент площади сечения относительно оси Оy, параллельной оси Ох и проходящей через начало координат.</param>
        /// <param name="Sz">Статический момент площади сечения относительно оси Оz, параллельной оси Оу и проходящей через начало координат </param>
        /// <param name="yc">Координата центра тяжести по оси у.</param>
        /// <param name="zc">Координата центра тяжести по оси z.</param>
        /// <param name="Jy">Момент инерции сечения относительно оси Оу, параллельной оси Ох и проходящей через начало координат.</param>
        /// <param name="Jz">Момент инерции сечения относительно оси Оz,параллельной оси Оу и проходящей через начало координат. </param>
        /// <param name="Jy0">Момент инерции сечения относительно центральной оси Оу.</param>
        /// <param name="Jz0">Момент инерции сечения относительно центральной оси Оz.</param>
        public static void CalculateParamGeometry(List<double[]> P1, out double Ac, out double Sy, out double Sz, out double yc, out double zc,
                                                          out double Jy, out double Jz, out double Jy0, out double Jz0)
        {
            // Treats each list entry's first two values as x and y and sums per-edge terms of the
            // closed polygon, which is closed automatically, so the first vertex must not be
            // repeated. Every result's sign follows the traversal: the unit square
            // (0,0),(1,0),(1,1),(0,1) listed counterclockwise gives Ac = -1, Sy = Sz = -0.5,
            // centroid 0.5, 0.5, Jy = Jz = -1/3 and Jy0 = Jz0 = -1/12.
            Ac = 0; Sy = 0; Sz = 0; yc = 0; zc = 0; Jy = 0; Jz = 0;
            for (int i = 0; i < P1.Count; i++)
            {
                int nextIndx = i + 1;
                // The last vertex pairs with the first to close the outline.
                if (nextIndx >= P1.Count) nextIndx = 0;
                Ac  = Ac  + GetdA(P1[i][0], P1[nextIndx][0], P1[i][1], P1[nextIndx][1]);
                Sy  = Sy  + GetSY(P1[i][0], P1[nextIndx][0], P1[i][1], P1[nextIndx][1]);
                Sz  = Sz  + GetSZ(P1[i][0], P1[nextIndx][0], P1[i][1], P1[nextIndx][1]);
                Jy  = Jy  + GetJy(P1[i][0], P1[nextIndx][0], P1[i][1], P1[nextIndx][1]);
                Jz  = Jz  + GetJz(P1[i][0], P1[nextIndx][0], P1[i][1], P1[nextIndx][1]);
            }
            // The sums are scaled by their constant factors 2, 6 and 12 once, after the loop.
            Ac = Ac / 2;
            Sy = Sy / 6;
            Sz = Sz / 6;
            // yc comes from Sz, whose terms use x values, so yc is the centroid's first coordinate
            // and zc its second; with zero area both stay 0.
            if (Ac != 0) 
                yc = Sz / Ac;
            if (Ac != 0) 
                zc = Sy / Ac;
            Jy = Jy / 12;
            Jz = Jz / 12;
            // Parallel-axis step from the moments about the origin axes to the moments about axes
            // through the centroid.
            Jy0 = Jy - Ac * zc * zc;
            Jz0 = Jz - Ac * yc * yc;
        }

        /// <summary>
        /// Вычисление геометрических характеристик полигонального сечения.
        /// </summary>
        /// <param name="P1">Координаты 2D объектов в XY плоскости (х_1,у_1,z_1,х_2,у_2,z_2,...) последние указывать не надо.</param>
        /// <param name="Ac">Площадь сечения.</param>
        /// <param name="Sy">Статический момент площади сечения относительно оси Оy, параллельной оси Ох и проходящей через начало координат.</param>
        /// <param name="Sz">Статический момент площади сечения относительно оси Оz, параллельной оси Оу и проходящей через начало координат </param>
        /// <param name="yc">Координата центра тяжести по оси у.</param>
        /// <param name="zc">Координата центра тяжести по оси z.</param>
        /// <param name="Jy">Момент инерции сечения относительно оси Оу, параллельной оси Ох и проходящей через начало координат.</param>
        /// <param name="Jz">Момент инерции сечения относительно оси Оz,параллельной оси Оу и проходящей через начало координат. </param>
        /// <param name="Jy0">Момент инерции сечения относительно центральной оси Оу.</param>
        /// <param name="Jz0">Момент инерции сечения относительно центральной оси Оz.</param>
        public static void CalculateParamGeometry(double[] P1, out double Ac, out double Sy, out double Sz, out double yc, out double zc,
                                                          out double Jy, out double Jz, out double Jy0, out double Jz0)
        {
            // Same sums for a flat x,y,z array; z is ignored and the length must be a multiple of
            // three, since i + 1 and nextIndx + 1 are read directly. An empty array leaves every
            // output at 0.
            Ac = 0; Sy = 0; Sz = 0; yc = 0; zc = 0; Jy = 0; Jz = 0;
            for (int i = 0; i < P1.Length; i += 3)                                                                                     
            {
                int nextIndx = i + 3;               
                if (nextIndx >= P1.Length) nextIndx = 0;
                Ac = Ac + GetdA(P1[i], P1[nextIndx], P1[i + 1], P1[nextIndx + 1]);
                Sy = Sy + GetSY(P1[i], P1[nextIndx], P1[i + 1], P1[nextIndx + 1]);
                Sz = Sz + GetSZ(P1[i], P1[nextIndx], P1[i + 1], P1[nextIndx + 1]);
                Jy = Jy + GetJy(P1[i], P1[nextIndx], P1[i + 1], P1[nextIndx + 1]);
                Jz = Jz + GetJz(P1[i], P1[nextIndx], P1[i + 1], P1[nextIndx + 1]);
            }
            Ac = Ac / 2;
            Sy = Sy / 6;
            Sz = Sz / 6;
            if (Ac != 0)
                yc = Sz / Ac;
            if (Ac != 0)
                zc = Sy / Ac;
            Jy = Jy / 12;
            Jz = Jz / 12;
            Jy0 = Jy - Ac * zc * zc;
            Jz0 = Jz - Ac * yc * yc;
        }

        private static double GetdA(double x1, double x2, double y1, double y2)
        {
            // Edge term for twice the area, (x2 - x1)(y1 + y2), the trapezoid under the edge;
            // edges running toward larger x add and those running back subtract.
            return (x2 - x1) * (y2 + y1);
        }

        private static double GetSY(double x1, double x2, double y1, double y2)
        {
            // Edge term for the first moment about the x axis, divided by 6 after summing.
            return (x2 - x1) * (y2 * y2 + y2 * y1 + y1 * y1);
        }

        private static double GetSZ(double x1, double x2, double y1, double y2)
        {
            // Edge term for the first moment about the y axis; it uses the y difference and x
            // values and is divided by 6 after summing.
            return (y1 - y2) * (x1 * x1 + x1 * x2 + x2 * x2);
        }

        private static double GetJy(double x1, double x2, double y1, double y2)
        {
            // Edge term for the second moment about the x axis, divided by 12 after summing.
            return (x2 - x1) * (y2 * y2 * y2 + y2 * y2 * y1 + y1 * y1 * y2 + y1 * y1 * y1);
        }

        private static double GetJz(double x1, double x2, double y1, double y2)
        {
            // Edge term for the second moment about the y axis, divided by 12 after summing.
            return (y1 - y2) * (x1 * x1 * x1 + x1 * x1 * x2 + x1 * x2 * x2 + x2 * x2 * x2);
        }

        public static int GetIndxSect(int pointsSize, int IndxOut)
        {
            // IndxOut / pointsSize is integer division, truncating toward zero, before Math.Floor
            // sees it, so Floor has nothing left to round; pointsSize must be non-zero, otherwise
            // a DivideByZeroException is thrown.
            int delta = (int)Math.Floor((double)(IndxOut / pointsSize));
            // A non-negative index reduces to its remainder: pointsSize 4 and IndxOut 9 give delta
            // 2, then 10 - 8 = 2, then 1.
            if (IndxOut >= 0)
            {
                IndxOut++;
                IndxOut -= delta * pointsSize;
                if (IndxOut == 0)
                {
                    IndxOut = 1;
                }
                IndxOut--;
            }
            else
            {
                // A negative index has pointsSize added once when the truncated quotient is 0:
                // IndxOut -1 with pointsSize 4 gives 3; anything still negative is returned as 0.
                delta++;
                IndxOut += delta * pointsSize;
            }
            return (IndxOut >= 0) ? IndxOut : 0;
        }       

        public static double GetRadius(double[] points)
        {
            // Returns the radius when the points look like a regular polygon around the centre of
            // their bounding box, otherwise 0; fewer than 8 points, as counted by PointsCount,
            // return 0.
            int len = points.PointsCount();
            if (len >= 8)
            {
                double[] box = GetBoundaryBox(points);
                int koef = 0;
                // rad is the distance from the first point to the box centre, the value every
                // other point is checked against.
                double rad = GetRadCirc(points, box);
                double[] firstP = points.get_Item(0);
                double[] secP = points.get_Item(1);
                double[] minbox = box.get_Item(0);                
                double[] maxbox = box.get_Item(1);
                double len1 = GetLength(firstP, secP);
                double[] center = NewPoint(minbox.X() + (maxbox.X() - minbox.X()) / 2,
                                          minbox.Y() + (maxbox.Y() - minbox.Y()) / 2,
                                          minbox.Z() + (maxbox.Z() - minbox.Z()) / 2);
                // The loop covers points 0 to len - 2 and the edge from each one to the next.
                for (int i = 0; i < len - 1; i++)
                {
                    int indx_2 = (i == len - 1) ? 0 : i + 1;
                    double[] cur = points.get_Item(i);
                    cur = SubXYZ(cur, center);
                    double radCer = GetLength(cur);
                    double len2 = GetLength(points.get_Item(i), points.get_Item(indx_2));
                    // Any point whose distance to the centre differs from rad by more than
                    // Epsilon, on an edge of non-zero length, ends the search with 0.
                    if (Math.Abs(rad - radCer) > Epsilon && Math.Abs(len2) > Epsilon)
                    {
                        return 0.0;
                    }
                    // koef counts edges whose length matches the current reference len1, which
                    // starts as the first edge and is replaced whenever a different length
                    // appears.
                    if (Math.Abs(len1 - len2) < Epsilon)
                    {
                        koef++;
                    }
                    else
                    {
                        len1 = len2;
                    }
                }
                // At least len - 4 matching edges are needed. Example: 8 evenly spaced points give
                // 7 matching edges, at least 4, so rad is returned.
                if (koef >= len - 4)
                {                    
                    return rad;
                }
            }
            return 0.0;
        }

        /// <summary>
        /// Вычисление радиуса кривой относительно центра бокса.
        /// </summary>
        private static double GetRadCirc(double[] points, double[] box)
        {
            // No points returns 0; otherwise the result is the distance from the first point to
            // the point midway between the box's first and second items.
            int count = points.Length / 3;
            if (count != 0)
            {
                double[] firstP = points.get_Item(0);
                double[] minbox = box.get_Item(0);
                double[] maxbox = box.get_Item(1);
                double[] center = NewPoint(minbox.X() + (maxbox.X() - minbox.X()) / 2,
                                          minbox.Y() + (maxbox.Y() - minbox.Y()) / 2,
                                          minbox.Z() + (maxbox.Z() - minbox.Z()) / 2);
                firstP = SubXYZ(firstP, center);
                return GetLength(firstP);
            }
            return 0.0;
        }
        /// <summary>
        /// Знаковая площадь треугольника в XY-плоскости.
        /// </summary>
        private static double SignedArea(double[] pt1, double[] pt2, double[] pt3)
        {
            // Half of the determinant form built from the three points' X() and Y() values; it is
            // positive when the points run counterclockwise in that plane and zero when they are
            // collinear.
            return ((pt1.X() * (pt2.Y() - pt3.Y()) +
                   pt2.X() * (pt3.Y() - pt1.Y()) +
                   pt3.X() * (pt1.Y() - pt2.Y())) / 2);
        }
        /// <summary>
        /// Окружность по трем точкам в XY-плоскости, последняя точка - это минимальная нижняя точка в XY-боксика
        /// </summary>
        public static bool CalculateCircle2D(double[] pt1, double[] pt2, double[] pt3, out double[] Center, out double radius)
        {
            Center = new double[3];
            radius = 0;
            double Area = SignedArea(pt1, pt2, pt3);
            // Collinear or nearly collinear points, |area| at most Epsilon, return false; any
            // triangle with area at most Epsilon, whatever its shape, returns false as well.
            if (Math.Abs(Area) <= Epsilon)
            {
                return false;//на одной прямой
            }
            double delta0 = pt1.Y() - pt2.Y();
            double delta1 = pt2.Y() - pt3.Y();
            double delta2 = pt3.Y() - pt1.Y();
            double delta40 = pt1.X() - pt2.X();
            double delta41 = pt2.X() - pt3.X();
            double delta42 = pt3.X() - pt1.X();
            // The factor 4 turns the area into the shared denominator of the circumcentre formula.
            // Example with X(), Y() values (0,0),(2,0),(0,2): area 2, denominator 8, centre (1,1),
            // radius measured to pt3 sqrt(2) = 1.414.
            Area *= 4;
            Center[0] = (pt1.X() * pt1.X() * delta1 + pt2.X() * pt2.X() * delta2 + pt3.X() * pt3.X() * delta0 - delta0 * delta1 * delta2) / Area;
            Center[1] = -(pt1.Y() * pt1.Y() * delta41 + pt2.Y() * pt2.Y() * delta42 + pt3.Y() * pt3.Y() * delta40 - delta42 * delta41 * delta40) / Area;
            // The centre takes pt1's Z() value; only two coordinates are solved.
            Center[2] = pt1.Z();
            radius = Math.Sqrt(Math.Pow(pt3.X() - Center.X(), 2) + Math.Pow(pt3.Y() - Center.Y(), 2));
            return true;
        }
        /// <summary>
        /// Вычисление угла ПИ/4 между диагоналями (левой и правой) для полигонального объекта в xy плоскости
        /// </summary>
        /// <param name="points">Полигональный боксик</param>
        /// <returns>Угол в радинах относительно оси ох</returns>
        public static double GetAngleSection(double[] points)
        {
            // The index and side outputs are discarded; only the angle is returned.
            int indx = 0;
            int rightOrLeft = 0;
            return GetAngleSection(points, ref indx, ref rightOrLeft);
        }
        public static double GetAngleSection(double[] points, ref int IndxOut, ref int Side)
        {
            int indx = -1;          
            double retvalue = 0;
            // Null input or fewer than three points returns 0 and leaves IndxOut and Side
            // unchanged.
            if (points == null || points.PointsCount() < 3)
            {
                return retvalue;
            }
            double[] box = GetBoundaryBox(points);
            int len = points.PointsCount();
            if (box.Length != 0)
            {           
                double[] minbox = box.get_Item(0);                
                // Picks the first vertex at the box's minimum x and y; if there is none, the last
                // vertex at minimum y is used.
                for (int i = 0; i < len; i++)
                {
                    double[] cur = points.get_Item(i);
                    if (Math.Abs(cur[0] - minbox[0]) < Epsilon && Math.Abs(cur[1] - minbox[1]) < Epsilon)
                    {
                        indx = i;
                        break;
                    }
                    if (Math.Abs(cur[1] - minbox[1]) < Epsilon) indx = i;
                }
                if (indx != -1)
                {                    
                    // Neighbours wrap around the closed outline.
                    int ind_1 = (indx > 0) ? indx - 1 : len - 1;
                    int ind1 = (indx == len - 1) ? 0 : indx + 1;
                    double[] minIndex = points.get_Item(indx);
                    double[] prevIndex = points.get_Item(ind_1);
                    double[] nextIndex = points.get_Item(ind1);
                    double[] firstPt;
                    double[] secPt;
                    // If the previous vertex lies clearly to the right, the angle between the edge
                    // to it (projected onto XY) and +X is used and Side = -1; if that angle
                    // exceeds pi/4, pi/2 is subtracted and IndxOut moves forward by one. Example:
                    // an edge at 60 degrees gives -30 degrees.
                    if (Math.Abs(minIndex.Y() - minbox.Y()) < Epsilon && (prevIndex.X() - minIndex.X() > Epsilon))
                    {                       
                        firstPt = UnitVector(SubXYZ(points.get_Item(ind_1), points.get_Item(indx)));//vlPrev
                        firstPt[2] = 0;                        
                        firstPt = UnitVector(firstPt);                        
                        secPt = new double[] { 1, 0, 0 };
                        IndxOut = indx;
                        Side = -1;
                        retvalue = Math.Acos(MultiplyScalar(firstPt, secPt));
                        if (retvalue > Math.PI / 4)
                        {
                            retvalue -= Math.PI / 2;
                            IndxOut += 1;
                        }
                    }
                    else
                    {                        
                        // Otherwise the edge to the next vertex is used in the same way with Side
                        // = 1, and IndxOut moves back by one when pi/2 is subtracted; the index
                        // change is not wrapped here. If neither neighbour lies to the right, 0 is
                        // returned and the refs keep their values.
                        if (Math.Abs(minIndex.Y() - minbox.Y()) < Epsilon && (nextIndex.X() - minIndex.X() > Epsilon))
                        {
                            secPt = UnitVector(SubXYZ(points.get_Item(ind1), points.get_Item(indx)));//vlNext
                            firstPt = new double[] { 1, 0, 0 };
                            IndxOut = indx;
                            Side = 1;
                            retvalue = Math.Acos(MultiplyScalar(secPt, firstPt));
                            if (retvalue > Math.PI / 4)
                            {
                                retvalue -= Math.PI / 2;
                                IndxOut -= 1;
                            }
                        }
                    }
                }
            }
            return retvalue;
        }
        /// <summary>
        /// Определение типа линии исходя из полученных координат.
        /// Если координата Х максимальна, то это линия, параллельная оси OX. Значит 0:
        /// Если координата Y максимальна, то это линия, параллельная оси OY. Значит 1:
        /// Если координата Z максимальна, то это линия, параллельная оси OZ. Значит 2:
        /// </summary>
        /// <param name="point1">3d-координаты первой точки линии</param>
        /// <param name="point2">3d-координаты последней точки линии</param>
        /// <returns>тип линии</returns>
        public static int GetTypeLineOrient(double[] point1, double[] point2)
        {
            // Returns the axis along which the segment's unit direction is largest: 0 for x, 1 for
            // y, 2 for z; ties within Epsilon go to the lower axis, so (1,1,0) gives 0, and a
            // zero-length segment also gives 0.
            double[] vl = SubXYZ(point2, point1);
            vl = UnitVector(vl);
            vl[0] = Math.Abs(vl[0]);
            vl[1] = Math.Abs(vl[1]);
            vl[2] = Math.Abs(vl[2]);
            double maxval = MaxVal(new double[] { vl[0], vl[1], vl[2] });
            if (Math.Abs(vl[0] - maxval) < Epsilon) 
                return 0;
            if (Math.Abs(vl[1] - maxval) < Epsilon)
                return 1;
            return 2;
        }

        /// <summary>
        /// Поиск параметров отрезка
        /// x = a * y + b
        /// y = b/a + (1/a) * x
        /// 1/a = k;
        /// y = k * x + c - формат, адаптированный под формат REXCurve2D, что позволяет не решать ряд уравнений
        /// </summary>
        /// <param name="Pt1">Первая точка</param>
        /// <param name="Pt2">Вторая точка</param>
        /// <param name="ParamA">Out parameter - та самая а (x = a * y + b)</param>
        /// <param name="ParamB">Out parameter - та самая b (y = b/a + (1/a) * x)</param>
        private static void SearchParamLine(double[] Pt1, double[] Pt2, out double ParamA, out double ParamB)
        {
            // Computes slope ParamA and intercept ParamB of y = ParamA*x + ParamB through Pt2; an
            // x run within Epsilon leaves the slope 0 and the intercept equal to Pt2's y.
            ParamA = 0; ParamB = 0;
            if (Math.Abs(Pt1[0] - Pt2[0]) > Epsilon)
            {                
                ParamA = (Pt1[1] - Pt2[1]) / (Pt1[0] - Pt2[0]);
            }
            ParamB = Pt2[1] - ParamA * Pt2[0];
        }

        private static double[] GetParamLine(double[] P1, double[] P2)
        {
            // Returns {slope, intercept} of y = k*x + c; when the x run is within Epsilon both
            // stay 0. Example: (0,1) and (2,5) give {2, 1}. A horizontal line on y = 0 also
            // produces {0, 0}, which PointCorssLine2D tells apart by the direction vector.
            double prA = 0;
            double prB = 0;
            double deltaX = P2[0] - P1[0];
            double deltaY = P2[1] - P1[1];
            if (Math.Abs(deltaX) > Epsilon)
            {
                prA = deltaY / deltaX;
                prB = P1[1] - prA * P1[0];
            }
            return new double[] { prA, prB };
        }

        private static double[] NewPoint(double[] point)
        {
            // Copies the first three entries into a new array, so changes to the copy do not touch
            // the source.
            double[] retPt = new double[3];
            retPt[0] = point[0];
            retPt[1] = point[1];
            retPt[2] = point[2];
            return retPt;
        }

        // Next methods for compatibility

        public static double GetLength(REXxyz p1, REXxyz p2)
        {
            // Each REXxyz overload from here on converts its arguments with getDblArray, calls the
            // double[] method of the same name and converts an array result back with
            // REXXYZExtension.getXYZ, so tolerances and edge cases are those of the array version.
            return GetLength(p1.getDblArray(), p2.getDblArray());
        }
        public static double GetLength(REXxyz vector)
        {
            return GetLength(vector.getDblArray());
        }
        public static double AngleBetweenVect(REXxyz Vect1, REXxyz Vect2)
        {
            return AngleBetweenVect(Vect1.getDblArray(), Vect2.getDblArray());
        }
        public static REXxyz SubXYZ(REXxyz pEnd, REXxyz pStart)
        {
            return REXXYZExtension.getXYZ(SubXYZ(pEnd.getDblArray(), pStart.getDblArray()));
        }
        public static REXxyz AddXYZ(REXxyz p1, REXxyz p2)
        {
            return REXXYZExtension.getXYZ(AddXYZ(p1.getDblArray(), p2.getDblArray()));
        }
        public static REXxyz MultiplyVector(REXxyz vector, double ratio)
        {
            return REXXYZExtension.getXYZ(MultiplyVector(vector.getDblArray(), ratio));
        }
        public static REXxyz MultiplyVector(REXxyz vector1, REXxyz vector2)
        {
            return REXXYZExtension.getXYZ(MultiplyVector(vector1.getDblArray(), vector2.getDblArray()));
        }
        public static double MultiplyScalar(REXxyz vector1, REXxyz vector2)
        {
            return MultiplyScalar(vector1.getDblArray(), vector2.getDblArray());
        }
        public static REXxyz UnitVector(REXxyz vector)
        {
            return REXXYZExtension.getXYZ(UnitVector(vector.getDblArray()));
        }

        /// <summary>
        /// Holds a frame as four REXxyz values; GetTransformDbl turns it into a TransformDbl for
        /// the array-based transform methods.
        /// </summary>
        public class TransformREXxyz
        {
            public REXxyz BasisX;
            public REXxyz BasisY;
            public REXxyz BasisZ;
            public REXxyz Origin;
            public TransformREXxyz()
            {
                // The default is the identity frame: unit axes and the origin at zero.
                BasisX = new REXxyz(1, 0, 0);
                BasisY = new REXxyz(0, 1, 0);
                BasisZ = new REXxyz(0, 0, 1);
                Origin = new REXxyz(0, 0, 0);
            }
            public TransformREXxyz(TransformDbl transform)
            {
                // Converts each array of a TransformDbl through REXXYZExtension.getXYZ.
                BasisX = REXXYZExtension.getXYZ(transform.BasisX);
                BasisY = REXXYZExtension.getXYZ(transform.BasisY);
                BasisZ = REXXYZExtension.getXYZ(transform.BasisZ);
                Origin = REXXYZExtension.getXYZ(transform.Origin);
            }
            public TransformREXxyz(TransformREXxyz transform)
            {               
                // Members go through REXXYZExtension.Clone instead of being assigned directly,
                // unlike the TransformDbl constructor above.
                BasisX = REXXYZExtension.Clone(transform.BasisX);
                BasisY = REXXYZExtension.Clone(transform.BasisY);
                BasisZ = REXXYZExtension.Clone(transform.BasisZ);
                Origin = REXXYZExtension.Clone(transform.Origin);
            }
            /// <summary>
            /// Gets the Transformation double in TransformDbl form.
            /// </summary>
            /// <returns>The REXxyz form as TransformDbl.</returns>
            public TransformDbl GetTransformDbl()
            {
                // A new TransformDbl is built on every call, and each REXxyz transform wrapper
                // below calls this once per invocation.
                TransformDbl trasf = new TransformDbl();
                trasf.BasisX = BasisX.getDblArray();
                trasf.BasisY = BasisY.getDblArray();
                trasf.BasisZ = BasisZ.getDblArray();
                trasf.Origin = Origin.getDblArray();
                return trasf;
            }
        }

        public static TransformREXxyz GetAnyTransformOfPlane(REXxyz Origin, REXxyz Normal)
        {
            // Wraps the array version and converts the TransformDbl it returns into a
            // TransformREXxyz.
            return new TransformREXxyz(GetAnyTransformOfPlane(Origin.getDblArray(), Normal.getDblArray()));
        }
        #region Transform
        public static IList<REXxyz> TransformManyPt2Global(IList<REXxyz> points, TransformREXxyz transform)
        {
            // A null transform returns the same list instance; otherwise a new list is built from
            // the converted flat array.
            if (transform != null)
                return REXXYZExtension.getXYZArray(TransformManyPt2Global(REXXYZExtension.getDblArray(points), transform.GetTransformDbl()));
            return points;
        }
        public static REXxyz TransformSinglePt2Global(REXxyz point, TransformREXxyz transform)
        {
            if (transform != null)
                return REXXYZExtension.getXYZ(TransformSinglePt2Global(point.getDblArray(), transform.GetTransformDbl()));
            return point;
        }
        public static IList<REXxyz> TransformManyPt2Local(IList<REXxyz> points, TransformREXxyz transform)
        {
            if (transform != null)
                return REXXYZExtension.getXYZArray(TransformManyPt2Local(REXXYZExtension.getDblArray(points), transform.GetTransformDbl()));
            return points;
        }
        public static REXxyz TransformSinglePt2Local(REXxyz point, TransformREXxyz transform)
        {
            if (transform != null)
                return REXXYZExtension.getXYZ(TransformSinglePt2Local(point.getDblArray(), transform.GetTransformDbl()));
            return point;
        }
        public static REXxyz TransformVector2Global(REXxyz vector, TransformREXxyz transform)
        {
            if (transform != null)
                return REXXYZExtension.getXYZ(TransformVector2Global(vector.getDblArray(), transform.GetTransformDbl()));
            return vector;
        }
        public static REXxyz TransformVector2Local(REXxyz vector, TransformREXxyz transform)
        {
            if (transform != null)
                return REXXYZExtension.getXYZ(TransformVector2Local(vector.getDblArray(), transform.GetTransformDbl()));
            return vector;
        }
        public static IList<REXxyz> TransofrmManyPtFlat2Global(IList<REXxyz> points, double Ang)
        {
            return REXXYZExtension.getXYZArray(TransofrmManyPtFlat2Global(REXXYZExtension.getDblArray(points), Ang));
        }
        public static IList<REXxyz> TransofrmManyPtFlat2Local(IList<REXxyz> points, double Ang)
        {
            return REXXYZExtension.getXYZArray(TransofrmManyPtFlat2Local(REXXYZExtension.getDblArray(points), Ang));
        }
        public static REXxyz TransofrmSinglePtFlat2Global(REXxyz point, double Ang)
        {
            return REXXYZExtension.getXYZ(TransofrmSinglePtFlat2Global(point.getDblArray(), Ang));
        }
        public static REXxyz TransofrmSinglePtFlat2Local(REXxyz point, double Ang)
        {
            return REXXYZExtension.getXYZ(TransofrmSinglePtFlat2Local(point.getDblArray(), Ang));
        }
        public static REXxyz RotateXY(REXxyz pt, double angle)
        {
            return REXXYZExtension.getXYZ(RotateXY(pt.getDblArray(), angle));
        }
        public static REXxyz RotateXY(REXxyz pt, REXxyz center, double angle)
        {
            return REXXYZExtension.getXYZ(RotateXY(pt.getDblArray(), center.getDblArray(), angle));
        }
        #endregion       
        public static double AngleAlpha(REXxyz P1, REXxyz P2)
        {
            return AngleAlpha(P1.getDblArray(), P2.getDblArray());
        }
        public static IList<REXxyz> GetBoundaryBox(IList<REXxyz> section)
        {
            // A null box from the array version, e.g. for fewer than two points, comes back as
            // null.
            double[] box = GetBoundaryBox(REXXYZExtension.getDblArray(section));
            if (box != null)
                return REXXYZExtension.getXYZArray(box);
            return null;
        }
        public static int OrientFreePtOnFace(REXxyz pt1Plane, REXxyz pt2Plane, REXxyz pt3Plane, REXxyz freePt)
        {
            return OrientFreePtOnFace(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray(), freePt.getDblArray());
        }
        /// <summary>
        /// Точка пересечения 2-ух линий в XY-плоскости.
        /// Так-же проверяется, принадлежит-ли точка пересечения обоим линиям CheckCommon = True
        /// </summary>
        /// <param name="P11Line">Начальная точка первой линии</param>
        /// <param name="P12Line">Конечная точка первой линии</param>
        /// <param name="P21Line">Начальная точка второй линии</param>
        /// <param name="P22Line">Конечная точка второй линии</param>
        /// <param name="CheckCommon">Флаг принадлежности нашей точки пересечения обоим линиям</param>        
        /// <param name="PtCross">Out Точка пересечения</param>
        /// <returns>True - если точка пересечения найдено, и она удовлетворяет CheckCommon, False - в остальных случаях </returns>
        public static bool PointCorssLine2D(REXxyz P11Line, REXxyz P12Line, REXxyz P21Line, REXxyz P22Line,
            bool CheckCommon ,
            out REXxyz PtCross)
        {
            // Unlike the array version, PtCross is null when false is returned and is set from the
            // array result only on success.
            PtCross = null;
            double[] _PtCross;
            bool res = PointCorssLine2D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(), CheckCommon, out _PtCross); ;
            if (res)
                PtCross = REXXYZExtension.getXYZ(_PtCross);            
            return res;
        }

        public static bool PointCorssLine2D(REXxyz P11Line, REXxyz P12Line, REXxyz P21Line, REXxyz P22Line,
            bool CheckCommonLine1, bool CheckCommonLine2,
            out REXxyz PtCross)
        {
            PtCross = null;
            double[] _PtCross;
            bool res = PointCorssLine2D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(),
                CheckCommonLine1, CheckCommonLine2, out _PtCross); ;
            if (res)
                PtCross = REXXYZExtension.getXYZ(_PtCross);
            return res;
        }

        /// <summary>
        /// Точка пересечения 2-ух линий в 3-мерном пространстве.
        /// Так-же проверяется, принадлежит-ли точка пересечения обоим линиям CheckCommon = True
        /// </summary>
        /// <param name="P11Line">Начальная точка первой линии</param>
        /// <param name="P12Line">Конечная точка первой линии</param>
        /// <param name="P21Line">Начальная точка второй линии</param>
        /// <param name="P22Line">Конечная точка второй линии</param>
        /// <param name="CheckCommon">Флаг принадлежности нашей точки пересечения обоим линиям</param>        
        /// <param name="PtCross">Out Точка пересечения</param>
        /// <returns>True - если точка пересечения найдено, и она удовлетворяет CheckCommon, False - в остальных случаях </returns>
        public static bool PointCorssLine3D(REXxyz P11Line, REXxyz P12Line, REXxyz P21Line, REXxyz P22Line,
            bool CheckCommon,
            out REXxyz PtCross)
        {
            PtCross = null;
            double[] _PtCross;
            bool res = PointCorssLine3D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(),
                CheckCommon, out _PtCross); ;
            if (res)
                PtCross = REXXYZExtension.getXYZ(_PtCross);
            return res;
        }
        public static bool PointOnLine(REXxyz pt1Line, REXxyz pt2Line, REXxyz Pt)
        {
            return PointOnLine(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
        }
        public static double DotProduct(REXxyz Vers1, REXxyz Vers2)
        {
            return DotProduct(Vers1.getDblArray(), Vers2.getDblArray());
        }
        public static bool PerpendicularVectors(REXxyz vector1, REXxyz vector2)
        {
            return PerpendicularVectors(vector1.getDblArray(), vector2.getDblArray());
        }
        public static REXxyz CrossProduct(REXxyz vector1, REXxyz vector2)
        {
            return REXXYZExtension.getXYZ(CrossProduct(vector1.getDblArray(), vector2.getDblArray()));
        }
        public static REXxyz CrossProductFace(REXxyz pt1Plane, REXxyz pt2Plane, REXxyz pt3Plane)
        {
            return REXXYZExtension.getXYZ(CrossProductFace(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray()));
        }
        public static double GetD(REXxyz ptPlane, REXxyz normal)
        {
            return GetD(ptPlane.getDblArray(), normal.getDblArray());
        }
        public static REXxyz PointCrossFlat(REXxyz pt1Plane, REXxyz pt2Plane, REXxyz pt3Plane,
            REXxyz pt1Line, REXxyz pt2Line)
        {
            return REXXYZExtension.getXYZ(PointCrossFlat(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray(),
             pt1Line.getDblArray(), pt2Line.getDblArray()));
        }
        public static  REXxyz PointCrossFlat(REXxyz origin, REXxyz Normal,
        REXxyz pt1Line, REXxyz pt2Line)
        {
            return REXXYZExtension.getXYZ(PointCrossFlat(origin.getDblArray(), Normal.getDblArray(),
                  pt1Line.getDblArray(), pt2Line.getDblArray()));
        }
        public static bool CheckTheSamePoint(REXxyz pt1, REXxyz pt2)
        {
            return CheckTheSamePoint(pt1.getDblArray(), pt2.getDblArray());
        }
        public static int InSideLineXY(REXxyz pt1Line, REXxyz pt2Line, REXxyz Pt)
        {
            return InSideLineXY(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
        }
        public static bool InsideObjectXY(IList<REXxyz> Object, REXxyz InsrtPt)
        {
            return InsideObjectXY(REXXYZExtension.getDblArray(Object), InsrtPt.getDblArray());
        }
        public static bool OrientSection(IList<REXxyz> Object)
        {
            return OrientSection(REXXYZExtension.getDblArray(Object));
        }
        public static int OrientationXY(IList<REXxyz> polyline)
        {
            return OrientationXY(REXXYZExtension.getDblArray(polyline));
        }
        public static double LineRelativeRatio(REXxyz pt1Line, REXxyz pt2Line, REXxyz Pt)
        {
            return LineRelativeRatio(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
        }
        public static REXxyz RelativeRatioLine(REXxyz pt1Line, REXxyz pt2Line, double ratio)
        {
            return REXXYZExtension.getXYZ(RelativeRatioLine(pt1Line.getDblArray(), pt2Line.getDblArray(), ratio));
        }

        public static bool CalculateCircle2D(REXxyz pt1, REXxyz pt2, REXxyz pt3, out REXxyz Center, out double radius)
        {
            // The initial array is replaced by the out argument of the array method.
            double[] center = new double[3];
            if (CalculateCircle2D(pt1.getDblArray(), pt2.getDblArray(), pt3.getDblArray(), out center, out radius))
            {
                Center = new REXxyz(center);
                return true;
            }
            // On failure Center is a new REXxyz() rather than null.
            Center = new REXxyz();
            return false;            
        }
        public static double GetRadius(IList<REXxyz> points)
        {
            return GetRadius(REXXYZExtension.getDblArray(points));
        }
        public static double GetAngleSection(IList<REXxyz> points)
        {
            return GetAngleSection(REXXYZExtension.getDblArray(points));
        }
        public static double GetAngleSection(IList<REXxyz> points, ref int IndxOut, ref int Side)
        {
            return GetAngleSection(REXXYZExtension.getDblArray(points), ref IndxOut, ref Side);
        }
        public static IList<REXxyz> XYZArrayConvert(double[] Myarray)
        {
            // Conversions between flat arrays, point lists and single points, delegating to
            // REXXYZExtension or getDblArray.
            return REXXYZExtension.getXYZArray(Myarray);
        }
        public static double[] XYZArrayConvert(IList<REXxyz> Myarray)
        {
            return REXXYZExtension.getDblArray(Myarray);
        }
        public static REXxyz XYZConvert(double[] _Pnt)
        {
            return REXXYZExtension.getXYZ(_Pnt);
        }
        public static double[] XYZConvert(REXxyz _Pnt)
        {
            return _Pnt.getDblArray();
        }
        public static int GetTypeLineOrient(REXxyz point1, REXxyz point2)
        {
            return GetTypeLineOrient(point1.getDblArray(), point2.getDblArray());
        }
        #endregion
    }
}
