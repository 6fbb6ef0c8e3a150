/*
 * Holds one point pattern as a mutable struct: coordinate arrays, connection directions,
 * orientation vectors, section sizes, and index and angle fields. The == operator tests tolerant
 * equality, comparing scalars first and then the vectors and point spacings present on both sides;
 * != is its negation. SwapStartAndEnd flips start and end data, and ApplyTransform rewrites the
 * arrays through a TransformDbl. Both methods mutate the struct, so call them on a variable or
 * field, because a call on a copy leaves the original unchanged.
 */
using REX.Common.Geometry;
using System;
using System.Collections.Generic;

namespace RebarGeometry
{
    /// <summary>
    ///	代表单位鋼筋H形截面的構造
    /// </summary>
    internal struct PointPattern
    {
        /// <summary> 截面形状坐标配列 </summary>
        public System.Double[] Points;

        public System.Int32 StyleIndex;

        /// <summary> 截面形状坐标配列 </summary>
        public System.Double[] Outline;

        public System.Int32 TypeIndex;

        /// <summary>鋼筋名称</summary>
        public System.String Label;

        public System.Double Radius;

        public System.Int32 StartIndex;

        public System.Int32 EndIndex;

        public System.Double StartAngle;

        public System.Double EndAngle;

        /// <summary>繋げるのに使う線分の開始</summary>
        public System.Double[] StartDirection;

        /// <summary>繋げるのに使う線分の終了</summary>
        public System.Double[] EndDirection;

        /// <summary>主筋鋼筋の接合方向のベクトル</summary>
        public System.Double[] NormalVector;

        /// <summary>フック方向</summary>
        public System.Double[] AxisVector;

        public System.Double Height;

        public System.Double Width;

        /// <summary>tw</summary>
        public System.Double WebThickness;

        /// <summary>tf</summary>
        public System.Double Thickness;

        public System.Int32 Variant;

        #region 等号

        /// <summary>
        /// 矩形梁の鋼筋の組の等価性を比較する
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool operator ==(PointPattern a, PointPattern b)
        {
            // Every floating comparison uses this absolute tolerance: radii 2.0 and 2.000005 are
            // equal, but 2.0 and 2.00002 are not.
            double tolerance = 0.00001;
            if (a is PointPattern && b is PointPattern)
            {
                // スカラー値を先に比較する
                if (Math.Abs(a.Radius - b.Radius) > tolerance) return false;
                // Of the sizes, only Radius, Width and WebThickness are compared. Height,
                // Thickness, the angles, Label and Outline take no part, so patterns differing
                // only there are equal.
                if (Math.Abs(a.Width - b.Width) > tolerance) return false;
                if (Math.Abs(a.WebThickness - b.WebThickness) > tolerance) return false;
                if (a.Variant != b.Variant) return false;
                if (a.StyleIndex != b.StyleIndex) return false;
                if (a.TypeIndex != b.TypeIndex) return false;
                if (a.StartIndex != b.StartIndex) return false;
                if (a.EndIndex != b.EndIndex) return false;

                // A vector is compared only when both sides have it. If either side is null the
                // check is skipped and does not make the patterns unequal. Non-null vectors are
                // read at indices 0 to 2.
                if (a.AxisVector != null && b.AxisVector != null)
                {
                    if (Math.Abs(a.AxisVector[0] - b.AxisVector[0]) > tolerance) return false;
                    if (Math.Abs(a.AxisVector[1] - b.AxisVector[1]) > tolerance) return false;
                    if (Math.Abs(a.AxisVector[2] - b.AxisVector[2]) > tolerance) return false;
                }

                // 線分の接続開始点
                if (a.StartDirection != null && b.StartDirection != null)
                {
                    if (Math.Abs(a.StartDirection[0] - b.StartDirection[0]) > tolerance) return false;
                    if (Math.Abs(a.StartDirection[1] - b.StartDirection[1]) > tolerance) return false;
                    if (Math.Abs(a.StartDirection[2] - b.StartDirection[2]) > tolerance) return false;
                }

                // 線分の接続終了点
                if (a.EndDirection != null && b.EndDirection != null)
                {
                    if (Math.Abs(a.EndDirection[0] - b.EndDirection[0]) > tolerance) return false;
                    if (Math.Abs(a.EndDirection[1] - b.EndDirection[1]) > tolerance) return false;
                    if (Math.Abs(a.EndDirection[2] - b.EndDirection[2]) > tolerance) return false;
                }

                // 鉄筋の場所接合方向のベクトル
                if (a.NormalVector != null && b.NormalVector != null)
                {
                    if (Math.Abs(a.NormalVector[0] - b.NormalVector[0]) > tolerance) return false;
                    if (Math.Abs(a.NormalVector[1] - b.NormalVector[1]) > tolerance) return false;
                    if (Math.Abs(a.NormalVector[2] - b.NormalVector[2]) > tolerance) return false;
                }

                // 形状
                if (a.Points != null && b.Points != null)
                {
                    // Arrays of different length are unequal; equal lengths go on to the spacing
                    // check.
                    if (a.Points.Length != b.Points.Length) return false;
                    // For a 9-element array this gives (9 + 1) / 3 = 3, so the loop below runs for
                    // i = 0 and 1.
                    int pointCount = (a.Points.Length + 1) / 3;   // 点データの数

                    VectorMath.VectorOps vectorOps =
                        new VectorMath.VectorOps();
                    // Compares the DistanceBetweenPoints results for index pairs (i + 1, i + 2),
                    // that is (1, 2) and (2, 3) in the example above. Only these distances are
                    // compared, never the raw coordinates.
                    for (System.Int32 i = 0; i < pointCount - 1; i++)
                    {
                        System.Double distanceA = vectorOps.DistanceBetweenPoints(a.Points, i + 1, i + 2);
                        System.Double distanceB = vectorOps.DistanceBetweenPoints(b.Points, i + 1, i + 2);
                        if (Math.Abs(distanceA - distanceB) > tolerance) return false;
                    }
                }

                // Reached only after every applicable check has passed.
                return true;
            }

            return true;
        }

        public static bool operator !=(PointPattern a, PointPattern b)
         {
             // Defined as the negation of ==, so both operators share the same tolerance and
             // null-skipping rules.
             if (a == b) return false;
             return true;
         }
        #endregion

        #region /// <summary> 開始側と終了側の値を入れ替え </summary>
        /// <summary>
        /// Swaps the index, angle and direction fields between the start and end sides; running it
        /// twice restores the original values.
        /// </summary>
        public void SwapStartAndEnd()
        {
            System.Int32 tempIndex = StartIndex;
            StartIndex = EndIndex;
            EndIndex = tempIndex;

            System.Double tempAngle = StartAngle;
            StartAngle = EndAngle;
            EndAngle = tempAngle;

            // 接続線分の座標も同様に
            System.Double[] tempStart = null;
            // The old start is copied aside first, because StartDirection is overwritten by the
            // next statement.
            if (StartDirection != null) { tempStart = new double[3]; StartDirection.CopyTo(tempStart, 0); }
            // A null end makes the start null, and the saved start, or null, becomes the end.
            // Non-null fields then point to new three-element arrays, not the previous ones.
            if (EndDirection != null) { StartDirection = new double[3]; EndDirection.CopyTo(StartDirection, 0); }
            else { StartDirection = null; }

            if (tempStart != null) { EndDirection = new double[3]; tempStart.CopyTo(EndDirection, 0); }
            else { EndDirection = null; }
        }
        #endregion

        #region /// <summary>ローカル座標変換</summary>
        /// <summary>
        /// Points and Outline go through the many-points helper; the direction and orientation
        /// vectors go through the vector helper.
        /// </summary>
        public void ApplyTransform(TransformDbl tdbl0)
        {
            // A null transform changes nothing. Each array is replaced by the helper's result only
            // when it has more than two elements; null or shorter arrays keep their value.
            if (tdbl0 != null)
            {
                // 座標配列
                if (Points != null && Points.GetLength(0) > 2)
                    Points = REXGeomUtilityBase.TransformManyPt2Local(Points, tdbl0);

                if (Outline != null && Outline.GetLength(0) > 2)
                    Outline = REXGeomUtilityBase.TransformManyPt2Local(Outline, tdbl0);

                // 線分
                if (StartDirection != null && StartDirection.GetLength(0) > 2)
                    StartDirection = REXGeomUtilityBase.TransformVector2Local(StartDirection, tdbl0);
                if (EndDirection != null && EndDirection.GetLength(0) > 2)
                    EndDirection = REXGeomUtilityBase.TransformVector2Local(EndDirection, tdbl0);

                // 鉄筋の配置方向
                if (NormalVector != null && NormalVector.GetLength(0) > 2)
                    NormalVector = REXGeomUtilityBase.TransformVector2Local(NormalVector, tdbl0);

                if (AxisVector != null && AxisVector.GetLength(0) > 2)
                    AxisVector = REXGeomUtilityBase.TransformVector2Local(AxisVector, tdbl0);
            }
        }
        #endregion
    }
}
