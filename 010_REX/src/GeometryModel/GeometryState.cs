/*
 * Holds the geometric description of a curve segment as plain fields and arrays, with tolerant
 * equality, direction reversal and transformation into a local system. Equality checks the origin,
 * the integer fields, three vectors and the point spacing along both curves, all within 1E-05.
 * Label, IsValid, Scale, Length, the parameter range and the control polygon take no part in it.
 * Reverse and ApplyTransform change the struct in place, so they must be called on a variable
 * rather than on a copy.
 */
using System;

namespace GeometryModel
{
    internal struct GeometryState
    {
        public double[] PrimaryCurve;
        public int Order;
        public bool IsValid;
        public double[] SecondaryCurve;
        public int Degree;
        public double[] StartTangents;
        public double[] EndTangents;
        public double[] StartPoint;
        public double[] ControlPolygon;
        public string Label;
        public double OriginX;
        public int StartIndex;
        public int EndIndex;
        public double MinParameter;
        public double MaxParameter;
        public double Scale;
        public double OriginY;
        public double OriginZ;
        public double Length;
        public int Kind;

        public static bool operator ==(GeometryState a, GeometryState b)
        {
            // Shared tolerance for every floating-point comparison below.
            double d = 1E-05;
            if (((object)a != null) && ((object)b != null))
            {
                // Compare doubles
                if (Math.Abs(a.OriginX - b.OriginX) > d) return false;
                if (Math.Abs(a.OriginY - b.OriginY) > d) return false;
                if (Math.Abs(a.OriginZ - b.OriginZ) > d) return false;

                // Compare ints
                if (a.Kind != b.Kind) return false;
                if (a.Order != b.Order) return false;
                if (a.Degree != b.Degree) return false;
                if (a.StartIndex != b.StartIndex) return false;
                if (a.EndIndex != b.EndIndex) return false;

                // Compare 3d vectors (arrays)
                if (a.StartPoint != null && b.StartPoint != null)
                {
                    // A vector is compared only when both sides have one; if either is null, that
                    // vector is skipped rather than counted as a difference. Indices 0 to 2 are
                    // read, so a non-null vector needs at least three entries.
                    if (Math.Abs(a.StartPoint[0] - b.StartPoint[0]) > d) return false;
                    if (Math.Abs(a.StartPoint[1] - b.StartPoint[1]) > d) return false;
                    if (Math.Abs(a.StartPoint[2] - b.StartPoint[2]) > d) return false;
                }

                if (a.StartTangents != null && b.StartTangents != null)
                {
                    if (Math.Abs(a.StartTangents[0] - b.StartTangents[0]) > d) return false;
                    if (Math.Abs(a.StartTangents[1] - b.StartTangents[1]) > d) return false;
                    if (Math.Abs(a.StartTangents[2] - b.StartTangents[2]) > d) return false;
                }

                if (a.EndTangents != null && b.EndTangents != null)
                {
                    if (Math.Abs(a.EndTangents[0] - b.EndTangents[0]) > d) return false;
                    if (Math.Abs(a.EndTangents[1] - b.EndTangents[1]) > d) return false;
                    if (Math.Abs(a.EndTangents[2] - b.EndTangents[2]) > d) return false;
                }

                // Compare point arrays
                if (a.PrimaryCurve != null && b.PrimaryCurve != null)
                {
                    // Curves of different array length are unequal. Otherwise they are compared by
                    // the values helper.DistanceBetweenPoints returns for consecutive index pairs,
                    // not by raw coordinates.
                    if (a.PrimaryCurve.Length != b.PrimaryCurve.Length) return false;

                    // An array of 9 entries gives nPts = (9 + 1) / 3 = 3, so the loop runs for i =
                    // 0 and 1 and compares the pairs (1, 2) and (2, 3).
                    int nPts = (a.PrimaryCurve.Length + 1) / 3;
                    var helper = new VectorMath.VectorOps();
                    for (int i = 0; i < nPts - 1; i++)   // The first point is the given point
                    {
                        double d1 = helper.DistanceBetweenPoints(a.PrimaryCurve, i + 1, i + 2);
                        double d2 = helper.DistanceBetweenPoints(b.PrimaryCurve, i + 1, i + 2);
                        if (Math.Abs(d1 - d2) > d) return false;
                    }
                }

                // The secondary curve follows the same rules as the primary one, including being
                // skipped when either side is null.
                if (a.SecondaryCurve != null && b.SecondaryCurve != null)
                {
                    if (a.SecondaryCurve.Length != b.SecondaryCurve.Length) return false;

                    int nPts = (a.SecondaryCurve.Length + 1) / 3;
                    var helper = new VectorMath.VectorOps();
                    for (int i = 0; i < nPts - 1; i++)   // The first point is the given point
                    {
                        double d1 = helper.DistanceBetweenPoints(a.SecondaryCurve, i + 1, i + 2);
                        double d2 = helper.DistanceBetweenPoints(b.SecondaryCurve, i + 1, i + 2);
                        if (Math.Abs(d1 - d2) > d) return false;
                    }
                }
            }

            return true;
        }
        public static bool operator !=(GeometryState a, GeometryState b)
        {
            if (a == b)
                return false;
            return true;
        }

        /// <summary>
        /// Swaps the start and end indices, the parameter range and the two tangent vectors so the
        /// segment runs the other way; the tangent values are moved, not negated.
        /// </summary>
        public void Reverse()
        {
            int aTemp = this.StartIndex;
            this.StartIndex = this.EndIndex;
            this.EndIndex = aTemp;

            double a2 = this.MinParameter;
            this.MinParameter = this.MaxParameter;
            this.MaxParameter = a2;

            double[] a0temp;
            // The start tangent is copied out first because the next block overwrites
            // StartTangents. The copies go into new three-element arrays, so each tangent must
            // have no more than three entries or CopyTo throws.
            if (this.StartTangents != null)
            {
                a0temp = new double[3];
                this.StartTangents.CopyTo(a0temp, 0);
            }
            else a0temp = null;

            if (this.EndTangents != null)
            {
                this.StartTangents = new double[3];
                this.EndTangents.CopyTo(this.StartTangents, 0);
            }
            else this.StartTangents = null;

            if (a0temp != null)
            {
                this.EndTangents = new double[3];
                a0temp.CopyTo(this.EndTangents, 0);
            }
            else this.EndTangents = null;
        }

        public void ApplyTransform(REX.Common.Geometry.TransformDbl transform)
        {
            // A null transform leaves the state unchanged.
            if (transform != null)
            {
                // Each array is replaced by the library's result only when it has at least three
                // entries; shorter or null arrays stay as they are. The two curves go through the
                // point transform, while the tangents, control polygon and start point go through
                // the vector transform.
                if (this.PrimaryCurve != null && this.PrimaryCurve.GetLength(0) > 2)
                    this.PrimaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(this.PrimaryCurve, transform);

                if (this.SecondaryCurve != null && this.SecondaryCurve.GetLength(0) > 2)
                    this.SecondaryCurve = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(this.SecondaryCurve, transform);

                if (this.StartTangents != null && this.StartTangents.GetLength(0) > 2)
                    this.StartTangents = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(this.StartTangents, transform);

                if (this.EndTangents != null && this.EndTangents.GetLength(0) > 2)
                    this.EndTangents = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(this.EndTangents, transform);

                if (this.ControlPolygon != null && this.ControlPolygon.GetLength(0) > 2)
                    this.ControlPolygon = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(this.ControlPolygon, transform);

                if (this.StartPoint != null && this.StartPoint.GetLength(0) > 2)
                    this.StartPoint = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(this.StartPoint, transform);
            }
        }
    }
}
