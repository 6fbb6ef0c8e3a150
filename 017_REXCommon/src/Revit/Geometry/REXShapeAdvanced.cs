/*
 * Describes one closed polygon in wall-local coordinates, where X runs along the wall and Z is
 * height, and derives a bounding box, four corner connection points and a winding direction from
 * it. The constructor copies the loop and must call SetBBox2D first, because SetConnectionPoints
 * reads the box's X extremes and SetOrientation uses the highest vertex found during the box scan.
 * TransformToGCS and TransformToLCS move the stored points between frames in place, and leave the
 * indices and Orientation untouched. REXBBox2D supplies an ordering that the nested comparer uses
 * to sort shapes from left to right.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using REX.Common.Geometry;

namespace REX.Common.Revit.Geometry
{
    public class REXShapeAdvanced
    {
        /// <summary>
        /// EdgeLoop is a new list, so transforms replace its entries without touching the caller's
        /// list.
        /// </summary>
        public List<XYZ> EdgeLoop { get; private set; }
        public REXBBox2D BBox2D { get; private set; }
        public XYZ LeftBottomConnPnt { get; private set; }
        /// <summary>
        /// Each index points into EdgeLoop and stays 0 when no vertex lies on that side of the box.
        /// </summary>
        public int LeftBottomConnPntIdx { get; private set; }
        public XYZ LeftTopConnPnt { get; private set; }
        public int LeftTopConnPntIdx { get; private set; }
        public XYZ RightBottomConnPnt { get; private set; }
        public int RightBottomConnPntIdx { get; private set; }
        public XYZ RightTopConnPnt { get; private set; }
        public int RightTopConnPntIdx { get; private set; }
        public REXShapeAdvancedOrientationType Orientation { get; private set; }
        /// <summary>
        /// The vertex with the largest Z, with ties going to the larger X; SetBBox2D sets it.
        /// </summary>
        private XYZ highest;//逆时针序列LCS最高点（用于判断Shape方向）
        private int highestidx;
        public REXShapeAdvanced(List<XYZ> edgeloop)//默认edgeloop在墙体Local坐标系
        {
            EdgeLoop = new List<XYZ>(edgeloop);
            SetBBox2D();
            SetConnectionPoints();
            SetOrientation();
        }
        /// <summary>
        /// Start and End are transformed as two opposite corners and are not recomputed per axis.
        /// The vertex order is kept, so the stored indices still match EdgeLoop.
        /// </summary>
        internal void TransformToGCS(TransformRvt transobj)
        {
            //Set for boundingbox
            BBox2D.Start = BBox2D.Start.TransformSinglePt2Global(transobj);
            BBox2D.End = BBox2D.End.TransformSinglePt2Global(transobj);
            //Set for edgeloop
            for (int i = 0; i < EdgeLoop.Count; i++)
                EdgeLoop[i] = EdgeLoop[i].TransformSinglePt2Global(transobj);
            //Connection points
            LeftBottomConnPnt = LeftBottomConnPnt.TransformSinglePt2Global(transobj);
            LeftTopConnPnt = LeftTopConnPnt.TransformSinglePt2Global(transobj);
            RightBottomConnPnt = RightBottomConnPnt.TransformSinglePt2Global(transobj);
            RightTopConnPnt = RightTopConnPnt.TransformSinglePt2Global(transobj);
        }
        /// <summary>
        /// This is the inverse of TransformToGCS, so a shape can make a round trip between frames.
        /// </summary>
        internal void TransformToLCS(TransformRvt transobj)
        {
            //Set for boundingbox
            BBox2D.Start = BBox2D.Start.TransformSinglePt2Local(transobj);
            BBox2D.End = BBox2D.End.TransformSinglePt2Local(transobj);
            //Set for edgeloop
            for (int i = 0; i < EdgeLoop.Count; i++)
                EdgeLoop[i] = EdgeLoop[i].TransformSinglePt2Local(transobj);
            //Connection points
            LeftBottomConnPnt = LeftBottomConnPnt.TransformSinglePt2Local(transobj);
            LeftTopConnPnt = LeftTopConnPnt.TransformSinglePt2Local(transobj);
            RightBottomConnPnt = RightBottomConnPnt.TransformSinglePt2Local(transobj);
            RightTopConnPnt = RightTopConnPnt.TransformSinglePt2Local(transobj);
        }
        #region For object initialization
        /// <summary>
        /// One pass finds the per-axis min and max and the highest vertex. For the loop
        /// (0,0,0),(4,0,0),(4,0,3),(0,0,3) this gives Start (0,0,0), End (4,0,3), and highest index
        /// 2, because the Z tie at 3 goes to the larger X. An empty loop assigns neither BBox2D nor
        /// highest.
        /// </summary>
        protected void SetBBox2D()//获取包围框
        {
            int num = EdgeLoop.Count;
            if (num > 0)
            {
                XYZ sp = EdgeLoop[0].Clone();
                double minx = sp.X;
                double maxx = sp.X;
                double miny = sp.Y;
                double maxy = sp.Y;
                double minz = sp.Z;
                double maxz = sp.Z;
                highest = sp;
                highestidx = 0;
                for (int i = 1; i < num; i++)
                {
                    sp = EdgeLoop[i];
                    if (minx > sp.X) minx = sp.X;
                    if (maxx < sp.X) maxx = sp.X;
                    if (miny > sp.Y) miny = sp.Y;
                    if (maxy < sp.Y) maxy = sp.Y;
                    if (minz > sp.Z) minz = sp.Z;
                    if (maxz < sp.Z)
                    {
                        maxz = sp.Z;
                        highest = sp;
                        highestidx = i;
                    }
                    else if (maxz.IsEqual(sp.Z) && sp.X > highest.X)
                    {
                        highest = sp;
                        highestidx = i;
                    }
                }
                BBox2D = new REXBBox2D(new XYZ(minx, miny, minz), new XYZ(maxx, maxy, maxz));
            }
        }
        protected void SetConnectionPoints()
        {
            LeftBottomConnPnt = LeftTopConnPnt = null;//点要输出，必须克隆构造新点，不然会导致EdgeLoops会被误操作
            LeftBottomConnPntIdx = LeftTopConnPntIdx = 0;
            RightBottomConnPnt = RightTopConnPnt = null;
            RightBottomConnPntIdx = RightTopConnPntIdx = 0;
            for (int i = EdgeLoop.Count, j = 0; j < i; j++)
            {
                XYZ pt = EdgeLoop[j];
                // The else-if means that a shape whose min X equals its max X fills only the left
                // points.
                if (pt.X.IsEqual(BBox2D.Start.X))
                {
                    // The strict comparisons keep the first vertex found at a given Z. For the
                    // rectangle above, the left bottom is index 0, the left top index 3, the right
                    // bottom index 1 and the right top index 2.
                    if (LeftBottomConnPnt == null || LeftBottomConnPnt.Z > pt.Z)
                    {
                        LeftBottomConnPnt = pt.Clone();
                        LeftBottomConnPntIdx = j;
                    }
                    if (LeftTopConnPnt == null || LeftTopConnPnt.Z < pt.Z)
                    {
                        LeftTopConnPnt = pt.Clone();
                        LeftTopConnPntIdx = j;
                    }
                }
                else if (pt.X.IsEqual(BBox2D.End.X))
                {
                    if (RightBottomConnPnt == null || RightBottomConnPnt.Z > pt.Z)
                    {
                        RightBottomConnPnt = pt.Clone();
                        RightBottomConnPntIdx = j;
                    }
                    if (RightTopConnPnt == null || RightTopConnPnt.Z < pt.Z)
                    {
                        RightTopConnPnt = pt.Clone();
                        RightTopConnPntIdx = j;
                    }
                }
            }
        }
        /// <summary>
        /// Winding is read from the edges entering and leaving the highest vertex, with prev and
        /// next wrapping around the loop ends. For the rectangle, vec1 is (0,0,3) and vec2 is
        /// (-4,0,0), so cross = 0*0 - 3*(-4) = 12, which is not negative and gives CLOCKWISE.
        /// </summary>
        protected void SetOrientation()
        {
            int prev = highestidx > 0 ? highestidx - 1 : EdgeLoop.Count - 1;
            int next = highestidx < EdgeLoop.Count - 1 ? highestidx + 1 : 0;
            XYZ vec1 = highest - EdgeLoop[prev];
            XYZ vec2 = EdgeLoop[next] - highest;
            double cross = vec1.X * vec2.Z - vec1.Z * vec2.X;
            Orientation = (cross < 0) ? REXShapeAdvancedOrientationType.ANTICLOCKWISE : REXShapeAdvancedOrientationType.CLOCKWISE;
        }
    #endregion
        /// <summary>
        /// Returns 0 when neither box orders before the other, which includes a null box.
        /// </summary>
        private class CompareByBBox2DHelper : IComparer<REXShapeAdvanced>
        {
            public int Compare(REXShapeAdvanced Shape1, REXShapeAdvanced Shape2)
            {
                if (Shape1.BBox2D < Shape2.BBox2D) return -1;
                if (Shape1.BBox2D > Shape2.BBox2D) return 1;
                return 0;
            }
        }
        internal static IComparer<REXShapeAdvanced> CompareByBBox2D()
        {
            return new CompareByBBox2DHelper();
        }
    }
    /// <summary>
    /// As built by SetBBox2D, Start holds the per-axis minima and End the maxima.
    /// </summary>
    public class REXBBox2D
    {
        public XYZ Start { get; set; }
        public XYZ End { get; set; }
        public REXBBox2D(XYZ start, XYZ end)
        {
            // The coordinates are copied, so the box never shares XYZ instances with the caller.
            Start = new XYZ(start.X, start.Y, start.Z);
            End = new XYZ(end.X, end.Y, end.Z);
        }
        /// <summary>
        /// Compares min X, then min Z, then max X, then max Z, ignoring Y; every step except the
        /// last uses tolerance. For example, boxes with equal min X and min Z of 0 and 2 put the
        /// first one first.
        /// </summary>
        public static bool operator <(REXBBox2D bbox1, REXBBox2D bbox2)
        {
            // Only Equals is overridden, so == here is a reference test and does not recurse.
            if (bbox1 == null || bbox2 == null) return false;
            double minx1 = bbox1.Start[0], maxx1 = bbox1.End[0];
            double minz1 = bbox1.Start[2], maxz1 = bbox1.End[2];
            double minx2 = bbox2.Start[0], maxx2 = bbox2.End[0];
            double minz2 = bbox2.Start[2], maxz2 = bbox2.End[2];

            if (minx1.IsEqual(minx2))
            {
                if (minz1.IsEqual(minz2))
                    if (maxx1.IsEqual(maxx2))
                        return maxz1 < maxz2;
                    else
                        return maxx1 < maxx2;
                return minz1 < minz2;
            }
            return minx1 < minx2;
        }
        public static bool operator >(REXBBox2D bbox1, REXBBox2D bbox2)
        {
            // Defined by swapping the operands of <, so both operators share one set of rules.
            return bbox2 < bbox1;
        }
        public override int GetHashCode()//哈希值
        {
            return base.GetHashCode();
        }
        public override bool Equals(object obj)
        {
            REXBBox2D bbx = obj as REXBBox2D;
            if (bbx == null) return false;
            // Both corners must match within Revit's IsAlmostEqualTo tolerance.
            return this.Start.IsAlmostEqualTo(bbx.Start) && this.End.IsAlmostEqualTo(bbx.End);
        }
    }
}
