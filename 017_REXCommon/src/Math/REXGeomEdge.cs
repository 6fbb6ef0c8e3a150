using System;
using System.Collections.Generic;
using REX.Common.Geometry;

namespace REX.Common.Math
{
    using Math = System.Math;
    /// <summary>
    /// An edge between two points, carrying a list of distinct inner points that can be ordered
    /// from Start towards End; most geometry here uses only x and y.
    /// </summary>
    class REXGeomEdge
    {
        REXxyz m_Start;
        REXxyz m_End;
        
        /// <summary>
        /// Inner points are kept free of duplicates only when added through AddInternalPt; the
        /// setter and direct list access bypass that check.
        /// </summary>
        List<REXxyz> m_InternalPoints;

        #region PROPERTIES
        public REXxyz Start
        {
            get { return m_Start; }
            set { m_Start = value; }
        }
        public REXxyz End
        {
            get { return m_End; }
            set { m_End = value; }
        }
        public List<REXxyz> InternalPoints
        {
            get { return m_InternalPoints; }
            set { m_InternalPoints = value; }
        }

        #endregion

        #region CONSTRUCTORS
        public REXGeomEdge()
        {
            InternalPoints = new List<REXxyz>();

            Start = new REXxyz();
            End = new REXxyz();
        }
        public REXGeomEdge(REXxyz in_start, REXxyz in_end)
        {
            Start = in_start;
            End = in_end;

            InternalPoints = new List<REXxyz>();
        }
        #endregion

        #region METHOD
        /// <summary>
        /// Adds the internal pt.
        /// </summary>
        /// <param name="in_pt">The in_pt.</param>
        public bool AddInternalPt(REXxyz in_pt)
        {
            // Duplicates are judged by CheckTheSamePoint, so a point within its tolerance of one
            // already held is rejected and false is returned.
            if (!ContainsPoint(in_pt, InternalPoints))
            {
                InternalPoints.Add(in_pt);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Orders inner points so they run from Start to End: by x when the edge has a real x
        /// extent, otherwise by y, ascending or descending to match the edge's direction.
        /// </summary>
        public void SortInternalPoints()
        {
            double tempX = End.x - Start.x;
            double tempY = End.y - Start.y;

            // A near-vertical edge has an x difference within Epsilon, so x cannot give the
            // direction and y decides instead.
            if (System.Math.Abs(tempX) > REXGeomUtilityBase.Epsilon)
            {
                if (tempX > 0)
                {
                    InternalPoints.Sort(new Comparison<REXxyz>(CompareLinePoints));
                }
                else
                {
                    InternalPoints.Sort(new Comparison<REXxyz>(CompareLinePoints2));
                }
            }
            else
            {
                if (tempY > 0)
                {
                    InternalPoints.Sort(new Comparison<REXxyz>(CompareLinePoints));
                }
                else
                {
                    InternalPoints.Sort(new Comparison<REXxyz>(CompareLinePoints2));
                }
            }
        }

        public bool ContainsInternalPoint(REXxyz in_pt)
        {
            return ContainsPoint(in_pt, InternalPoints);
        }

        /// <summary>
        /// Returns the position of the first inner point matching in_pt within tolerance, or -1
        /// when none matches.
        /// </summary>
        public int GetIndexOfInternalPt(REXxyz in_pt)
        {
            int count = 0;
            foreach (REXxyz pt in InternalPoints)
            {
                if (REXGeomUtilityBase.CheckTheSamePoint(pt.getDblArray(),in_pt.getDblArray() ))
                    return count;

                count++;
            }
            return -1;
        }

        /// <summary>
        /// Determines whether [is end point] [the specified in_pt].
        /// </summary>
        /// <param name="in_pt">The in_pt.</param>
        /// <returns></returns>
        public bool IsEndPoint(REXxyz in_pt)
        {
            if (REXGeomUtilityBase.CheckTheSamePoint(End.getDblArray(), in_pt.getDblArray()))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Determines whether [is start point] [the specified in_pt].
        /// </summary>
        /// <param name="in_pt">The in_pt.</param>
        /// <returns></returns>
        public bool IsStartPoint(REXxyz in_pt)
        {
            if (REXGeomUtilityBase.CheckTheSamePoint(Start.getDblArray(), in_pt.getDblArray()))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Determines whether the specified pt is on edge.
        /// </summary>
        /// <param name="pt">The point.</param>
        /// <returns>
        /// 	<c>true</c> if the specified point is on edge; otherwise, <c>false</c>.
        /// </returns>
        public bool IsPointOnEdge(REXxyz pt)
        {
            if (REXGeomUtilityBase.PointOnLine(Start.getDblArray(), End.getDblArray(), pt.getDblArray()))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the vector.
        /// </summary>
        /// <returns></returns>
        public REXxyz GetVector()
        {
            // Only x and y are taken; z of both ends is dropped and the result has z = 0.
            REXxyz vector = new REXxyz(End.x - Start.x ,End.y - Start.y);
            return vector;
        }

        /// <summary>
        /// Gets the unit vector.
        /// </summary>
        /// <returns></returns>
        public REXxyz GetUnitVector()
        {
            REXxyz vec = GetVector();
            // For a zero-length edge the unit vector depends on how UnitVector treats a zero
            // vector.
            double[] unitVec = REXGeomUtilityBase.UnitVector(vec.getDblArray());
            return new REXxyz(unitVec[0],unitVec[1]);
        }

        /// <summary>
        /// Determines whether [is same unit vector] [the specified in_ed].
        /// </summary>
        /// <param name="in_ed">The in_ed.</param>
        /// <returns></returns>
        public bool IsSameUnitVector(REXGeomEdge in_ed)
        {
            // Compares directions, not lines: parallel edges pointing opposite ways give false,
            // and z is ignored.
            return REXGeomUtilityBase.CheckTheSamePoint(GetUnitVector().getDblArray(), in_ed.GetUnitVector().getDblArray());
        }

        /// <summary>
        /// Determines whether [is line crossing me] [the specified arg PT1].
        /// </summary>
        /// <param name="argPt1">The arg PT1.</param>
        /// <param name="argPt2">The arg PT2.</param>
        /// <param name="CrossPoint">The cross point.</param>
        /// <returns></returns>
        public bool IsLineCrossingMe(REXxyz argPt1, REXxyz argPt2, out REXxyz CrossPoint)
        {
            // The result keeps only x and y of the crossing point; z is set to 0.
            double[] cross=new double[3];
            if (REXGeomUtilityBase.PointCorssLine3D(Start.getDblArray(), End.getDblArray(), argPt1.getDblArray(), argPt2.getDblArray(),true, out cross))
            {
                CrossPoint = new REXxyz(cross[0], cross[1]);
                return true;
            }

            // CrossPoint is always assigned, even when no crossing is found, so callers get the
            // origin rather than null.
            CrossPoint = new REXxyz();
            return false;
        }

        /// <summary>
        /// Determines whether [is line crossing me] [the specified in_ed].
        /// </summary>
        /// <param name="in_ed">The in_ed.</param>
        /// <param name="CrossPoint">The cross point.</param>
        /// <returns></returns>
        public bool IsLineCrossingMe(REXGeomEdge in_ed, out REXxyz CrossPoint)
        {
            return IsLineCrossingMe(in_ed.Start, in_ed.End, out CrossPoint);
        }

        /// <summary>
        /// Determines whether [is line cross through me] [the specified arg PT1].
        /// </summary>
        /// <param name="argPt1">The arg PT1.</param>
        /// <param name="argPt2">The arg PT2.</param>
        /// <returns></returns>
        public bool IsLineCrossThroughMe(REXxyz argPt1, REXxyz argPt2)
        {
            // A line that merely touches the edge at one of its own ends counts as not crossing
            // through.
            if (IsPointOnEdge(argPt1))
                return false;
            if (IsPointOnEdge(argPt2))
                return false;

            double[] cross = new double[3];
            if (REXGeomUtilityBase.PointCorssLine3D(End.getDblArray(), Start.getDblArray(), argPt1.getDblArray(), argPt2.getDblArray(), true, out cross))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Determines whether [is line cross through me] [the specified in_ed].
        /// </summary>
        /// <param name="in_ed">The in_ed.</param>
        /// <returns></returns>
        public bool IsLineCrossThroughMe(REXGeomEdge in_ed)
        {
            return IsLineCrossThroughMe(in_ed.Start, in_ed.End);
        }

        /// <summary>
        /// Gets the center of the edge.
        /// </summary>
        /// <returns></returns>
        public REXxyz GetCenter()
        {
            return new REXxyz((Start.x + End.x) / 2, (Start.y + End.y) / 2);
        }

        /// <summary>
        /// Gets the int point from plate.
        /// </summary>
        /// <param name="in_dx">The dx.</param>
        /// <param name="in_start">if set to <c>true</c> [in_start].</param>
        /// <returns></returns>
        public REXxyz GetIntPoint(double in_dx, bool in_start)
        {
            REXxyz vect = new REXxyz(End.x - Start.x, End.y - Start.y);
            double[] unit = REXGeomUtilityBase.UnitVector(vect.getDblArray());
            vect.x = unit[0] * in_dx;
            vect.y = unit[1] * in_dx;
            if (in_start)
            {
                vect.x += Start.x;
                vect.y += Start.y;
            }
            else
            {
                vect.x = End.x - vect.x;
                vect.y = End.y - vect.y;
            }

            return vect;
        }

        /// <summary>
        /// Gets the int point.
        /// </summary>
        /// <param name="in_dx">The in_dx.</param>
        /// <param name="pt">The pt.</param>
        /// <returns></returns>
        public REXxyz GetIntPoint(double in_dx, REXxyz pt)
        {
            REXxyz vect = new REXxyz(End.x - Start.x, End.y - Start.y);
            double[] unit = REXGeomUtilityBase.UnitVector(vect.getDblArray());
            vect.x = unit[0] * in_dx;
            vect.y = unit[1] * in_dx;
            vect.x += pt.x;
            vect.y += pt.y;
            return vect;
        }

        /// <summary>
        /// Containses the point.
        /// </summary>
        /// <param name="in_pt">The in_pt.</param>
        /// <param name="in_list">The in_list.</param>
        /// <returns></returns>
        public static bool ContainsPoint(REXxyz in_pt, List<REXxyz> in_list)
        {
            foreach (REXxyz pt in in_list)
            {
                if (REXGeomUtilityBase.CheckTheSamePoint(pt.getDblArray(), in_pt.getDblArray()))
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Containses the last point.
        /// </summary>
        /// <param name="in_pt">The in_pt.</param>
        /// <param name="in_list">The in_list.</param>
        /// <returns></returns>
        public static bool ContainLastPoint(REXxyz in_pt, List<REXxyz> in_list)
        {
            // An empty list has no last point, so the answer is false.
            if (in_list.Count <= 0)
                return false;
            if (REXGeomUtilityBase.CheckTheSamePoint(in_list[in_list.Count - 1].getDblArray(), in_pt.getDblArray()))
                return true;
            return false;
        }

        /// <summary>
        /// Compares the line points.
        /// </summary>
        /// <param name="arg1">The arg1.</param>
        /// <param name="arg2">The arg2.</param>
        /// <returns></returns>
        static int CompareLinePoints(REXxyz arg1, REXxyz arg2)
        {
            if (System.Math.Abs(arg1.x - arg2.x) < REXGeomUtilityBase.Epsilon)
                return arg1.y.CompareTo(arg2.y);
            else
                return arg1.x.CompareTo(arg2.x);
        }

        /// <summary>
        /// Compares the line points2.
        /// </summary>
        /// <param name="arg1">The arg1.</param>
        /// <param name="arg2">The arg2.</param>
        /// <returns></returns>
        static int CompareLinePoints2(REXxyz arg1, REXxyz arg2)
        {
            if (System.Math.Abs(arg1.x - arg2.x) < REXGeomUtilityBase.Epsilon)
                return -arg1.y.CompareTo(arg2.y);
            else
                return -arg1.x.CompareTo(arg2.x);
        }
        #endregion

    }
}
