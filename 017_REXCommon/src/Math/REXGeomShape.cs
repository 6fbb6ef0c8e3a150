/*
 * Models a closed polygon in the XY plane as a vertex list plus edges that link consecutive
 * vertices and close back to the first, and builds union, difference and intersection of two such
 * polygons, or splits one polygon where it crosses itself. Each Boolean operation aligns the
 * orientation of the two shapes, rebuilds their edges, marks every crossing as an internal point
 * on the edges it lies on, and sorts those points. It then traces result loops by walking edges
 * forward with each shape's current-edge cursor, switching to the other shape at crossings. The
 * private workers signal containment or disjoint shapes by throwing ExceptionGeomAnalyzer, and the
 * public overloads turn that into an EGeomResult plus a fallback list. The input shapes are
 * changed along the way: shape 2 may be reversed, edges are rebuilt and cursors moved.
 */
using REX.Common.Geometry;
using System;
using System.Collections.Generic;

namespace REX.Common.Math
{
    /// <summary>
    /// Holds mutable state (points, edges with their internal points, and an edge cursor) that the
    /// static operations read and change while tracing, so one instance should not be used by two
    /// operations at once.
    /// </summary>
    internal class REXGeomShape
    {
        /// <summary>
        /// Vertex list held by reference; ReversePoints reverses it in place, so the list a caller
        /// passed in changes too.
        /// </summary>
        List<REXxyz> m_PointsList;
        /// <summary>
        /// Edge i runs from PointsList[i] to PointsList[i + 1], and the last edge runs from the
        /// last point back to PointsList[0], so there are as many edges as points.
        /// </summary>
        List<REXGeomEdge> m_EdgesList; // link points
        /// <summary>
        /// Backing index for the edge cursor; reads and writes go through CurrentEdIndex, which
        /// folds any out-of-range value back to 0.
        /// </summary>
        int m_currIndex;

        public List<REXxyz> PointsList
        {
            get
            {
                return m_PointsList;
            }
            set
            {
                m_PointsList = value;
            }
        }

        public List<REXGeomEdge> EdgesList
        {
            get
            {
                return m_EdgesList;
            }
            set
            {
                m_EdgesList = value;
            }
        }

        /// <summary>
        /// Wraps around: any value at or past EdgesList.Count, or below 1, becomes 0. With 4 edges,
        /// index 3 plus one stores 0, which is how MoveNextEdge cycles past the closing edge.
        /// </summary>
        public int CurrentEdIndex
        {
            get
            {
                if (m_currIndex > 0 && m_currIndex < EdgesList.Count)
                {
                    return m_currIndex;
                }
                else
                {
                    m_currIndex = 0; return m_currIndex;
                }

            }
            set
            {
                if (value > 0 && value < EdgesList.Count)
                {
                    m_currIndex = value;
                }
                else
                {
                    m_currIndex = 0;
                }
            }
        }
        /// <summary>
        /// Small offset, ten times the shared epsilon, used to place probe points just beside a
        /// crossing so inside/outside tests are not made exactly on a boundary.
        /// </summary>
        static double dx { get { return REXGeomUtilityBase.Epsilon * 10; } }

        /// <summary>
        /// Edge under the cursor; the tracing loops read its InternalPoints and End and move it
        /// with MoveNextEdge or the SetCurrentEdge methods.
        /// </summary>
        public REXGeomEdge CurrentEdge{get{return EdgesList[CurrentEdIndex];}}
        //*****************************************************************************************************

        public REXGeomShape(List<REXxyz> in_ptlist)
        {
            // The list is stored, not copied, and CreateEdges reads PointsList[Count - 1], so at
            // least one point is needed; a single point yields one edge from the point to itself.
            PointsList = in_ptlist;
            EdgesList = new List<REXGeomEdge>();
            CreateEdges();
        }

        /// <summary>
        /// Puts the cursor back on the first edge, the edge that starts at PointsList[0].
        /// </summary>
        public void ResetEdgeIter()
        {
            CurrentEdIndex = 0;

        }
        /// <summary>
        /// Steps the cursor forward; from the last edge the setter folds it back to 0, so repeated
        /// calls go round the shape.
        /// </summary>
        public void MoveNextEdge()
        {
            CurrentEdIndex++;
        }

        /// <summary>
        /// Finds the edge holding in_pt as an internal point. The first edge where it is internal
        /// but not that edge's end point wins and gives true; edges where it is also an end point
        /// are only remembered, the later one overwriting the earlier.
        /// </summary>
        public bool SetCurrentEdgeOfIntPoint(REXxyz in_pt)
        {
            int i;
            int j = -1;
            for (i = 0; i < EdgesList.Count; i++)
            {
                if (EdgesList[i].ContainsInternalPoint(in_pt))
                {
                    if (EdgesList[i].IsEndPoint(in_pt))
                    {
                        j = i;
                    }
                    else
                    {
                        CurrentEdIndex = i;
                        return true;

                    }

                }
            }
            // When no edge held the point strictly inside, the cursor moves to the remembered
            // end-point edge only if that index is above zero; either way the result is false.
            if (j > 0)
            {
                CurrentEdIndex = j;
            }
            return false;

        }
        /// <summary>
        /// Same search as SetCurrentEdgeOfIntPoint, but in_ed and the edges on either side of it
        /// are left out, so a self-crossing point is matched to another edge rather than to the
        /// edge the walk is already on.
        /// </summary>
        public bool SetCurrentEdgeOfIntPoint4Devide(REXxyz in_pt, REXGeomEdge in_ed)
        {
            int i;
            int j = -1;
            // Position of the edge the walk came from; the neighbour tests below are relative to
            // it.
            int k = EdgesList.IndexOf(in_ed);
            for (i = 0; i < EdgesList.Count; i++)
            {
                // Skips in_ed itself and its previous and next edges by index.
                if (i != k && i != k + 1 && i != k - 1)
                {
                    // Wraparound neighbours: when k is the first edge, the last edge is also
                    // adjacent and is skipped, and the next test skips edge 0 when k is the last
                    // edge. With 5 edges and k = 0, edges 0, 1 and 4 are skipped.
                    if (k != 0 || i != EdgesList.Count - 1)
                    {
                        if (i != 0 || k != EdgesList.Count - 1)
                        {
                            if (EdgesList[i].ContainsInternalPoint(in_pt))
                            {
                                if (EdgesList[i].IsEndPoint(in_pt))
                                {
                                    j = i;
                                }
                                else
                                {
                                    CurrentEdIndex = i;
                                    return true;
                                }

                            }
                        }
                    }
                }
            }
            if (j > 0)
            {
                CurrentEdIndex = j;
            }
            return false;

        }
        /// <summary>
        /// Puts the cursor on the first edge whose start is in_pt; returns false and leaves the
        /// cursor unchanged if none matches. Tracing uses this to start a loop at a vertex.
        /// </summary>
        public bool SetCurrentEdgeOfStartPoint(REXxyz in_pt)
        {
            for (int i = 0; i < EdgesList.Count; i++)
            {
                if (EdgesList[i].IsStartPoint(in_pt))
                {
                    CurrentEdIndex = i;
                    return true;
                }
            }
            return false;

        }

        /// <summary>
        /// Out-of-range indices fall back to edge 0, so asking for the edge after the last one
        /// gives the first, matching the closed shape.
        /// </summary>
        public REXGeomEdge GetEdgeOfIndex(int i)
        {
            if (i >= EdgesList.Count || i < 0)
            {
                return EdgesList[0];
            }
            else
            {
                return EdgesList[i];
            }

        }
        /// <summary>
        /// Builds a new list with a new REXxyz made from each point, so the result does not share
        /// the list with PointsList.
        /// </summary>
        public List<REXxyz> GetCopyOfCoords()
        {
            List<REXxyz> lista = new List<REXxyz>();
            foreach (REXxyz pt in PointsList)
            {

                lista.Add(new REXxyz(pt));
            }
            return lista;
        }
        /// <summary>
        /// Orientation flag from the flattened coordinates; it is only compared between two shapes
        /// in SetSameOrient and SetOpositeOrient.
        /// </summary>
        public bool GetOrient()
        {
            return REXGeomUtilityBase.OrientSection(GetDblArray());
        }
        /// <summary>
        /// Flattens points into x, y, 0 triples, dropping z. Points (1,2) and (3,4) give [1, 2, 0,
        /// 3, 4, 0].
        /// </summary>
        public double[] GetDblArray()
        {
            double[] lista = new double[PointsList.Count * 3];
            int i = 0;
            foreach (REXxyz pt in PointsList)
            {

                lista[i] = pt.x;
                i++;
                lista[i] = pt.y;
                i++;
                lista[i] = 0;
                i++;
            }
            return lista;
        }
        /// <summary>
        /// Calls CalculateParamGeometry on the flattened points and returns only its first out
        /// value; the other eight outputs are discarded.
        /// </summary>
        public double GetA()
        {

            double a, b, c, A, d, f, ad, bd, cd;
            REXGeomUtilityBase.CalculateParamGeometry(GetDblArray(), out a, out b, out c, out A, out d, out f, out ad, out bd, out cd);

            return a;
        }
        /// <summary>
        /// Bounding box of the vertices. Min and max both start at the first point, so a value
        /// above the max cannot also be below the min and the else-if is enough. An empty list
        /// returns false and leaves both refs unchanged.
        /// </summary>
        public bool GetMinMax(ref REXxyz inout_min, ref REXxyz inout_max)
        {
            if (PointsList.Count > 0)
            {
                double ymin = PointsList[0].y;
                double ymax = PointsList[0].y;
                double xmin = PointsList[0].x;
                double xmax = PointsList[0].x;
                foreach (REXxyz pt in PointsList)
                {
                    if (pt.y > ymax)
                    {
                        ymax = pt.y;
                    }
                    else if (pt.y < ymin)
                    {
                        ymin = pt.y;
                    }

                    if (pt.x > xmax)
                    {
                        xmax = pt.x;
                    }
                    else if (pt.x < xmin)
                    {
                        xmin = pt.x;
                    }
                }
                inout_max = new REXxyz(xmax, ymax);
                inout_min = new REXxyz(xmin, ymin);
                return true;
            }
            return false;

        }
        /// <summary>
        /// Total internal points over all edges; used to size the loop breakers during tracing.
        /// </summary>
        public int GetInternalCount()
        {
            int ret = 0;

            foreach (REXGeomEdge ed in EdgesList)
            {
                ret = ret + ed.InternalPoints.Count;
            }
            return ret;
        }
        /// <summary>
        /// Reversing flips traversal direction; CreateEdges then rebuilds every edge, which drops
        /// any internal points on the old edges and resets the cursor.
        /// </summary>
        public void ReversePoints()
        {
            PointsList.Reverse();
            CreateEdges();
        }

        /// <summary>
        /// Clearing first means every internal point recorded on the old edges is lost, so
        /// intersection marking must come after the last call to this.
        /// </summary>
        void CreateEdges()
        {
            EdgesList.Clear();
            for (int i = 0; i < PointsList.Count - 1; i++)
            {
                EdgesList.Add(new REXGeomEdge(PointsList[i], PointsList[i + 1]));
            }
            // Closing edge from the last point back to the first.
            EdgesList.Add(new REXGeomEdge(PointsList[PointsList.Count - 1], PointsList[0]));
            // New edges invalidate the old cursor position, so it is put back on edge 0.
            ResetEdgeIter();

        }

        /// <summary>
        /// Point-in-polygon test on the flattened XY coordinates.
        /// </summary>
        public bool IsPointInsideMe(REXxyz pt)
        {
            return REXGeomUtilityBase.InsideObjectXY(GetDblArray(), pt.getDblArray());

        }
        /// <summary>
        /// True as soon as any edge reports the point on it; a shape with no edges gives false.
        /// </summary>
        public bool IsPointOnline(REXxyz pt)
        {
            foreach (REXGeomEdge ed in EdgesList)
            {
                if (ed.IsPointOnEdge(pt))
                {
                    return true;
                }
            }
            return false;

        }
        /// <summary>
        /// Same scan as IsPointOnline but returns the first matching edge, or null when none
        /// matches.
        /// </summary>
        public REXGeomEdge GetLinePointOn(REXxyz pt)
        {

            foreach (REXGeomEdge ed in EdgesList)
            {
                if (ed.IsPointOnEdge(pt))
                {
                    return ed;
                }
            }
            return null;

        }
        /// <summary>
        /// in_shape counts as inside when all its vertices are inside this shape and no pair of
        /// edges crosses away from their end points.
        /// </summary>
        public bool IsShapeInsideMe(REXGeomShape in_shape)
        {
            double[] dblshape = in_shape.GetDblArray();

            // Any vertex of in_shape outside this shape rules containment out at once.
            foreach (REXxyz pt in in_shape.PointsList)
            {
                if (!IsPointInsideMe(pt))
                {
                    return false;
                }
            }
            foreach (REXGeomEdge ed in EdgesList)
            {
                foreach (REXGeomEdge ed2 in in_shape.EdgesList)
                {
                    REXxyz crosspt = new REXxyz();
                    if (ed.IsLineCrossingMe(ed2, out crosspt))
                    {
                        // A crossing strictly inside both edges means the boundaries pass through
                        // each other, so in_shape cannot be inside.
                        if (!ed2.IsStartPoint(crosspt) && !ed2.IsEndPoint(crosspt) && !ed.IsStartPoint(crosspt) && !ed.IsEndPoint(crosspt))
                        {
                            return false;
                        }
                        // For a crossing at an end point, the midpoint of in_shape's edge decides:
                        // it must lie inside this shape, or the edge runs out along the touching
                        // vertex.
                        crosspt = ed2.GetCenter();
                        if (!IsPointInsideMe(crosspt))
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Sorts each edge's internal points; the tracing loops take InternalPoints[k + 1] as the
        /// next crossing along the edge and depend on this order.
        /// </summary>
        public void SortEdgesIntPoints()
        {
            foreach (REXGeomEdge ed in EdgesList)
            {
                ed.SortInternalPoints();
            }
        }

        #region STATIC MENBERS
        /// <summary>
        /// Union. On success, returns Ok with the traced outline or outlines. On a thrown
        /// ExceptionGeomAnalyzer, returns its code with a fallback list: the containing shape when
        /// one holds the other, both shapes when they are apart, or an empty list for any other
        /// code.
        /// </summary>
        public static EGeomResult AddShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2, out List<REXGeomShape> shapes)
        {
            shapes = new List<REXGeomShape>();
            try
            {
                shapes = AddShapes(in_Shape1, in_Shape2);

            }
            catch (ExceptionGeomAnalyzer e)
            {
                // Shape1inShape2 means shape 1 adds nothing, so shape 2 alone is the union, and
                // the reverse for Shape2inShape1.
                switch (e.error)
                {
                    case EGeomResult.Shape1inShape2:
                        shapes.Add(in_Shape2);
                        break;
                    case EGeomResult.Shape2inShape1:
                        shapes.Add(in_Shape1);
                        break;
                    case EGeomResult.SeparateShapes:
                        shapes.Add(in_Shape1);
                        shapes.Add(in_Shape2);
                        break;
                }
                return e.error;

            }
            return EGeomResult.Ok;
        }
        /// <summary>
        /// Difference, shape 1 minus shape 2. A hole (Shape2inShape1) is returned as both shapes,
        /// outer first. Disjoint shapes leave shape 1 as it is. Shape1inShape2 and other codes give
        /// an empty list, since nothing of shape 1 remains.
        /// </summary>
        public static EGeomResult SubstractShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2, out List<REXGeomShape> shapes)
        {
            shapes = new List<REXGeomShape>();
            try
            {
                shapes = SubstractShapes(in_Shape1, in_Shape2);

            }
            catch (ExceptionGeomAnalyzer e)
            {
                switch (e.error)
                {
                    case EGeomResult.Shape2inShape1:
                        {
                            shapes.Add(in_Shape1);
                            shapes.Add(in_Shape2);
                            break;
                        }
                    case EGeomResult.SeparateShapes:
                        {
                            shapes.Add(in_Shape1);
                            break;
                        }
                }
                return e.error;

            }
            return EGeomResult.Ok;

        }
        /// <summary>
        /// Intersection. When one shape holds the other, the inner one is the result.
        /// SeparateShapes and other codes give an empty list along with the code.
        /// </summary>
        public static EGeomResult ProductShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2, out List<REXGeomShape> shapes)
        {
            shapes = new List<REXGeomShape>();
            try
            {
                shapes = ProductShapes(in_Shape1, in_Shape2);

            }
            catch (ExceptionGeomAnalyzer e)
            {
                // Shape1inShape2 means the overlap is shape 1 itself; Shape2inShape1 means it is
                // shape 2.
                switch (e.error)
                {
                    case EGeomResult.Shape1inShape2:
                        shapes.Add(in_Shape1);
                        break;
                    case EGeomResult.Shape2inShape1:
                        shapes.Add(in_Shape2);
                        break;
                }
                return e.error;

            }
            return EGeomResult.Ok;

        }
        /// <summary>
        /// Intersection computed through differences (see the private overload). The fallback lists
        /// match those of ProductShapes: the inner shape when one holds the other, empty otherwise.
        /// </summary>
        public static EGeomResult ProductShapes_SubstractMode(REXGeomShape in_Shape1, REXGeomShape in_Shape2, out List<REXGeomShape> shapes)
        {
            shapes = new List<REXGeomShape>();
            try
            {
                shapes = ProductShapes_SubstractMode(in_Shape1, in_Shape2);

            }
            catch (ExceptionGeomAnalyzer e)
            {
                switch (e.error)
                {
                    case EGeomResult.Shape1inShape2:
                        shapes.Add(in_Shape1);
                        break;
                    case EGeomResult.Shape2inShape1:
                        shapes.Add(in_Shape2);
                        break;
                }
                return e.error;

            }
            return EGeomResult.Ok;

        }
        /// <summary>
        /// Splits one self-crossing polygon into simple loops. Each walk starts at a vertex not yet
        /// used, follows edges forward, and at each self-crossing jumps to the other edge through
        /// that point. The walk closes when it reaches the end of an edge that ends at the start
        /// vertex.
        /// </summary>
        public static List<REXGeomShape> DevideShapesWhereIntersect(REXGeomShape in_Shape1)
        {

            List<REXGeomShape> resultList = new List<REXGeomShape>();
            // Marks every crossing between edges that are not adjacent as an internal point on
            // both edges and returns the distinct crossing points.
            List<REXxyz> characterStartPoints = SetIntersectionPoints(in_Shape1);
            List<REXxyz> characterStartPointsCopy = new List<REXxyz>();
            List<REXxyz> AddedPointsCopy = new List<REXxyz>();

            // A shape that does not cross itself is returned as the only element.
            if (characterStartPoints.Count == 0)
            {
                resultList.Add(in_Shape1);
                return resultList;
            }
            //define boundries of shape, define first characPoint
            //add point to shape //from shape 1 and set current edge and end point, find to where you move
            //note boudrypoint
            // take next outside point 
            //set current edge on shape 1
            //rtake next detection characpoints

            in_Shape1.SortEdgesIntPoints();

            in_Shape1.ResetEdgeIter();

            // Candidate start points are the original vertices that are not themselves crossing
            // points.
            foreach (REXxyz pt in in_Shape1.PointsList)
            {
                if (!REXGeomEdge.ContainsPoint(pt, characterStartPoints))
                {
                    characterStartPointsCopy.Add(new REXxyz(pt));
                }
            }

            // Each pass traces one loop; points appended to a loop go into AddedPointsCopy, so a
            // vertex already used by an earlier loop is not picked as a new start.
            while (true)
            {
                int k = -1;
                // Null means every candidate vertex already lies on some traced loop, which ends
                // the split.
                REXxyz pt1 = GetNotExistingPointOnList(characterStartPointsCopy, AddedPointsCopy);

                if (pt1 == null)
                {
                    break;
                }
                List<REXxyz> list = new List<REXxyz>();
                in_Shape1.SetCurrentEdgeOfStartPoint(pt1);
                list.Add(new REXxyz(pt1));
                AddedPointsCopy.Add(new REXxyz(pt1));
                double[] boudrypointcoords = pt1.getDblArray();

                // k is the index of the last internal point consumed on the current edge; -1 means
                // none yet.
                while (true)
                {
                    // No internal point remains after k on this edge, so the walk reaches the
                    // edge's end point.
                    if (in_Shape1.CurrentEdge.InternalPoints.Count - 1 <= k)
                    {//if all checked
                        // Reaching the start vertex again closes the loop.
                        if (REXGeomUtilityBase.CheckTheSamePoint(in_Shape1.CurrentEdge.End.getDblArray(), boudrypointcoords))
                        {
                            break;   // safty close
                        }
                        else
                        {
                            // Appends the vertex once, records it as used, and moves to the next
                            // edge with a fresh k.
                            if (!REXGeomEdge.ContainsPoint(in_Shape1.CurrentEdge.End, list))
                            {
                                AddedPointsCopy.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                                list.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                            }
                            in_Shape1.MoveNextEdge();
                            k = -1;
                        }
                    }
                    else
                    {

                        // Next crossing along this edge, in the order set by SortEdgesIntPoints.
                        REXxyz charstartpt = in_Shape1.CurrentEdge.InternalPoints[k + 1];
                        // Moves the cursor to another edge through this crossing, leaving out the
                        // current edge and its neighbours; the boolean result is not read.
                        bool leasssep = in_Shape1.SetCurrentEdgeOfIntPoint4Devide(charstartpt, in_Shape1.CurrentEdge);

                        // Continues after the crossing on the edge the cursor now points to. If
                        // the search did not move the cursor, this is the crossing's own index on
                        // the same edge, so the walk just steps past it.
                        k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(charstartpt);
                        if (!REXGeomEdge.ContainsPoint(charstartpt, list))
                        {
                            list.Add(new REXxyz(charstartpt));
                            AddedPointsCopy.Add(new REXxyz(charstartpt));
                        }

                    }
                }

                // Loops of one or two points enclose nothing and are dropped.
                if (list.Count > 2)
                {
                    resultList.Add(new REXGeomShape(list));
                }
            }
            return resultList;
        }
        #endregion

        #region STATIC PRIVATE MENBERS
        /// <summary>
        /// Union worker. Both shapes run the same way round so that a forward walk on either,
        /// switching at crossings, follows the combined outline. Tracing starts only from vertices
        /// that lie outside the other shape.
        /// </summary>
        private static List<REXGeomShape> AddShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            // Reversing, when needed, applies only to shape 2 and rebuilds its edges.
            SetSameOrient(in_Shape1, in_Shape2);

            List<REXxyz> AddedPoints = new List<REXxyz>();
            List<REXxyz> charStartPoints_Shape1 = new List<REXxyz>();
            List<REXxyz> charStartPoints_Shape2 = new List<REXxyz>();

            // Vertices outside the other shape are taken before edges are rebuilt; they seed the
            // tracing passes below.
            charStartPoints_Shape1 = GetStartPointListOfShape(in_Shape1, in_Shape2, true);
            charStartPoints_Shape2 = GetStartPointListOfShape(in_Shape2, in_Shape1, true);

            // Fresh edges remove internal points left by earlier operations before the new
            // crossings are marked.
            in_Shape1.CreateEdges();
            in_Shape2.CreateEdges();

            List<REXxyz> intPoints = new List<REXxyz>();

            // Marks crossings on edges of both shapes and returns the distinct crossing points;
            // AddedPoints collects the add-mode start points.
            intPoints = SetIntersectionPoints(in_Shape1, in_Shape2, EGeomOperation.add, AddedPoints);

            // The containment tests run after the crossings are marked and are checked before the
            // empty-crossing test, so a shape inside the other is reported as containment rather
            // than as separate.
            if (in_Shape1.IsShapeInsideMe(in_Shape2))
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.Shape2inShape1);
            }
            if (in_Shape2.IsShapeInsideMe(in_Shape1))
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.Shape1inShape2);
            }
            // No crossings and no containment means the shapes are apart.
            if (intPoints.Count == 0)
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.SeparateShapes);
            }

            // Sorted internal points and reset cursors are required by the tracing loops, which
            // read the next crossing by index.
            in_Shape1.SortEdgesIntPoints();
            in_Shape2.SortEdgesIntPoints();
            in_Shape1.ResetEdgeIter();
            in_Shape2.ResetEdgeIter();

            List<REXxyz> charStartPoints_Copy_forIteration = new List<REXxyz>();
            REXGeomShape firstShape, secondShape;

            firstShape = in_Shape1;
            secondShape = in_Shape2;

            List<REXGeomShape> resultShapesList = new List<REXGeomShape>();//list for the result shapes

            // Both passes share one used-points list, so an outline traced from shape 1's vertices
            // is not traced again from shape 2's.
            IterateThrewEndPoints(firstShape, secondShape, charStartPoints_Copy_forIteration, charStartPoints_Shape1, resultShapesList);
            IterateThrewEndPoints(secondShape, firstShape, charStartPoints_Copy_forIteration, charStartPoints_Shape2, resultShapesList);
            return resultShapesList;

        }
        /// <summary>
        /// Difference worker. Shape 2 is made to run opposite to shape 1, so a forward walk along
        /// shape 2 between crossings follows the cut edge in the direction the result outline
        /// needs. Tracing starts at crossings first, then from shape 1 vertices outside shape 2.
        /// </summary>
        private static List<REXGeomShape> SubstractShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            // Reversing, when needed, applies only to shape 2 and rebuilds its edges.
            SetOpositeOrient(in_Shape1, in_Shape2);

            List<REXxyz> AddedPoints = new List<REXxyz>();
            List<REXxyz> charStartPoints_Shape1 = new List<REXxyz>();

            // Shape 1 vertices outside shape 2, read before the edges are rebuilt.
            charStartPoints_Shape1 = GetStartPointListOfShape(in_Shape1, in_Shape2, true);

            in_Shape1.CreateEdges();
            in_Shape2.CreateEdges();

            List<REXxyz> intPoints = new List<REXxyz>();

            // In subtract mode, AddedPoints receives crossings where the probe just past the
            // crossing along shape 2's edge lies inside shape 1.
            intPoints = SetIntersectionPoints(in_Shape1, in_Shape2, EGeomOperation.substract, AddedPoints);
            // Without crossings the case is containment in either direction, shape 1 holding shape
            // 2 tested first, or else the shapes are apart.
            if (intPoints.Count == 0)
            {
                if (in_Shape1.IsShapeInsideMe(in_Shape2))
                {
                    throw new ExceptionGeomAnalyzer(EGeomResult.Shape2inShape1);
                }
                if (in_Shape2.IsShapeInsideMe(in_Shape1))
                {
                    throw new ExceptionGeomAnalyzer(EGeomResult.Shape1inShape2);
                }
                throw new ExceptionGeomAnalyzer(EGeomResult.SeparateShapes);
            }

            in_Shape1.SortEdgesIntPoints();
            in_Shape2.SortEdgesIntPoints();
            in_Shape1.ResetEdgeIter();
            in_Shape2.ResetEdgeIter();

            List<REXxyz> charStartPoints_Copy_forIteration = new List<REXxyz>();
            REXGeomShape firstShape, secondShape;
            firstShape = in_Shape1;
            secondShape = in_Shape2;

            List<REXGeomShape> resultShapesList = new List<REXGeomShape>();//list for the result shapes
            // Loops traced from crossing points come first and mark their points as used.
            IterateThrewInternalPoints4Substract(firstShape, secondShape, charStartPoints_Copy_forIteration, AddedPoints, resultShapesList);
            // Remaining shape 1 vertices outside shape 2 that no earlier loop used start further
            // loops, such as pieces that were not reached from a crossing.
            IterateThrewEndPoints(firstShape, secondShape, charStartPoints_Copy_forIteration, charStartPoints_Shape1, resultShapesList);
            return resultShapesList;

        }
        /// <summary>
        /// Intersection worker. Unlike the other workers, containment is tested before orientation
        /// is set and edges are rebuilt. Crossings are marked in both directions, and loops are
        /// traced from each shape's start crossings.
        /// </summary>
        private static List<REXGeomShape> ProductShapes(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            // Runs on the shapes as passed in, before any reversal or edge rebuild.
            if (in_Shape1.IsShapeInsideMe(in_Shape2))
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.Shape2inShape1);
            }
            if (in_Shape2.IsShapeInsideMe(in_Shape1))
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.Shape1inShape2);
            }
            // Reversing, when needed, applies only to shape 2 and rebuilds its edges.
            SetSameOrient(in_Shape1, in_Shape2);

            List<REXxyz> addedPoints_fromShape1 = new List<REXxyz>();
            List<REXxyz> addedPoints_fromShape2 = new List<REXxyz>();

            in_Shape1.CreateEdges();
            in_Shape2.CreateEdges();

            List<REXxyz> intPoints = new List<REXxyz>();
            List<REXxyz> intPoints_1 = new List<REXxyz>();

            // Two passes with the roles swapped. Each collects crossings where the probe along the
            // second shape's edge falls inside the first shape, which become that first shape's
            // starting points.
            intPoints = SetIntersectionPoints(in_Shape1, in_Shape2, EGeomOperation.product, addedPoints_fromShape1);
            intPoints_1 = SetIntersectionPoints(in_Shape2, in_Shape1, EGeomOperation.product, addedPoints_fromShape2);

            // Only when neither pass found a crossing are the shapes treated as apart.
            if (intPoints.Count == 0 && intPoints_1.Count == 0)
            {
                throw new ExceptionGeomAnalyzer(EGeomResult.SeparateShapes);
            }

            in_Shape1.SortEdgesIntPoints();
            in_Shape2.SortEdgesIntPoints();
            in_Shape1.ResetEdgeIter();
            in_Shape2.ResetEdgeIter();

            List<REXxyz> charStartPoints_Copy_forIteration = new List<REXxyz>();
            REXGeomShape firstShape, secondShape;
            firstShape = in_Shape1;
            secondShape = in_Shape2;

            List<REXGeomShape> resultShapesList = new List<REXGeomShape>();//list for the result shapes

            // Traces from shape 1's starting crossings, then from shape 2's, sharing the
            // used-points list so one overlap region is not output twice.
            IterateThrewInternalPoints4Product(firstShape, secondShape, charStartPoints_Copy_forIteration, addedPoints_fromShape1, resultShapesList);
            IterateThrewInternalPoints4Product(secondShape, firstShape, charStartPoints_Copy_forIteration, addedPoints_fromShape2, resultShapesList);
            return resultShapesList;
        }
        /// <summary>
        /// Uses A ∩ B = A − (A − B): first the parts of shape 1 outside shape 2, then each part is
        /// cut away from shape 1. Exceptions from the first subtraction pass through to the public
        /// overload.
        /// </summary>
        private static List<REXGeomShape> ProductShapes_SubstractMode(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            // Changes shape 1 (edges rebuilt) before it is used again below.
            List<REXGeomShape> subShapes = SubstractShapes(in_Shape1, in_Shape2);
            List<REXGeomShape> resultShapes = new List<REXGeomShape>();
            resultShapes.Add(in_Shape1);
            // Each subtraction replaces the whole working list, so pieces already split off are
            // cut by later parts too.
            foreach (REXGeomShape sh in subShapes)
            {
                resultShapes = SubstractShapeFromList(in_shapeList: resultShapes, in_shape2substract: sh);
            }
            return resultShapes;
        }

        /// <summary>
        /// Marks where shape 2's boundary truly passes through shape 1's boundary. For each
        /// crossing, a probe just past it along ed2 is tested against shape 1; when the crossing is
        /// a shape 2 vertex, a second probe on the adjacent shape 2 edge is tested too. Only
        /// crossings with probes on opposite sides are recorded. Each recorded crossing goes onto
        /// both edges and into the result. Some are also added to inout_charPoints as start points,
        /// chosen by in_op.
        /// </summary>
        private static List<REXxyz> SetIntersectionPoints(REXGeomShape in_Shape1, REXGeomShape in_Shape2, EGeomOperation in_op, List<REXxyz> inout_charPoints)
        {
            List<REXxyz> ResultPointsList = new List<REXxyz>();

            int index1 = -1;
            foreach (REXGeomEdge ed1 in in_Shape1.EdgesList)
            {
                int index2 = -1;
                index1++;
                foreach (REXGeomEdge ed2 in in_Shape2.EdgesList)
                {
                    index2++;
                    REXxyz intersectpt = new REXxyz();
                    // The out value is read only when the edges cross.
                    if (ed1.IsLineCrossingMe(ed2, out intersectpt))
                    {
                        bool shape2end = false;
                        bool shape2start = false;
                        bool shape1end = false;
                        bool shape1start = false;
                        REXxyz pointForNextLineCheck = null;
                        int indexPlus = 0;
                        // Which end of each edge the crossing coincides with decides where probes
                        // go and whether it can be a start point.
                        shape2end = ed2.IsEndPoint(intersectpt);
                        shape2start = ed2.IsStartPoint(intersectpt);
                        shape1end = ed1.IsEndPoint(intersectpt);
                        shape1start = ed1.IsStartPoint(intersectpt);
                        REXxyz fp;
                        // The probe leaves the crossing by dx, or by -dx when the crossing is
                        // ed2's end, presumably so it stays on ed2.
                        if (!shape2end)
                        {
                            fp = ed2.GetIntPoint(dx, intersectpt);
                        }
                        else
                        {
                            fp = ed2.GetIntPoint(-dx, intersectpt);
                        }

                        // Side of shape 1 on which ed2 continues past the crossing.
                        bool inside1 = in_Shape1.IsPointInsideMe(fp);
                        // Defaulting to the opposite side makes a crossing strictly inside ed2
                        // always pass the test below.
                        bool inside2 = !inside1;

                        // At a shape 2 vertex, the edge on the other side of that vertex decides
                        // the second side: the previous edge for a start, the next edge for an
                        // end.
                        if ((shape2start || shape2end) && index2 < in_Shape2.EdgesList.Count)
                        {
                            if (shape2start)
                            {
                                indexPlus = index2 - 1;
                            }

                            else
                            {
                                indexPlus = index2 + 1;
                            }


                            // Wraparound: with 4 edges, the edge before edge 0 is edge 3 and the
                            // edge after edge 3 is edge 0.
                            if (indexPlus >= in_Shape2.EdgesList.Count)
                            {
                                indexPlus = 0;
                            }
                            if (indexPlus < 0)
                            { indexPlus = in_Shape2.EdgesList.Count - 1; }
                            // Probe on the neighbouring edge, using the overload that takes a
                            // boolean for which end to measure from.
                            pointForNextLineCheck = in_Shape2.EdgesList[indexPlus].GetIntPoint(dx, !shape2start);

                            // A probe lying on shape 1's boundary is counted as outside, so a
                            // shape 2 edge running along shape 1 does not count as entering it.
                            inside2 = in_Shape1.IsPointInsideMe(pointForNextLineCheck);
                            if (in_Shape1.IsPointOnline(pointForNextLineCheck))
                            {
                                inside2 = false;
                            }
                        }
                        // Same side on both probes means shape 2 only touches shape 1 here, and
                        // the crossing is ignored.
                        if (inside2 != inside1)
                        {
                            // Marks the crossing on both edges so the tracing loops can switch
                            // shapes there.
                            ed1.AddInternalPt(intersectpt);
                            ed2.AddInternalPt(intersectpt);
                            if (!REXGeomEdge.ContainsPoint(intersectpt, ResultPointsList))
                            {
                                ResultPointsList.Add(new REXxyz(intersectpt));
                            }

                            // A point is added to the start list at most once.
                            if (!REXGeomEdge.ContainsPoint(intersectpt, inout_charPoints)) // new boundary start points
                            {

                                // Add mode starts where shape 2 leaves shape 1 (probe outside);
                                // subtract and product modes start where it enters (probe inside).
                                if ((inside1 && (in_op == EGeomOperation.substract || in_op == EGeomOperation.product))
                                    ||
                                    (!inside1 && in_op == EGeomOperation.add))
                                {
                                    // Crossings at ed2's end, or whose probe lies on shape 1's
                                    // boundary, are not used as start points.
                                    if (!in_Shape1.IsPointOnline(fp) && !shape2end)
                                    {
                                        inout_charPoints.Add(new REXxyz(intersectpt));
                                    }
                                }

                            }

                        }
                    }

                }
            }

            return ResultPointsList;
        }
        /// <summary>
        /// Self-crossing overload: tests every ordered pair of distinct, non-adjacent edges of one
        /// shape, so each unordered pair is tested twice. The result keeps one copy of each point
        /// through ContainsPoint.
        /// </summary>
        private static List<REXxyz> SetIntersectionPoints(REXGeomShape in_Shape1)
        {
            List<REXxyz> ResultPointsList = new List<REXxyz>();

            int index1 = -1;
            foreach (REXGeomEdge ed1 in in_Shape1.EdgesList)
            {
                int index2 = -1;
                index1++;
                foreach (REXGeomEdge ed2 in in_Shape1.EdgesList)
                {
                    index2++;
                    // Neighbouring edges always share a vertex, so they are excluded to avoid
                    // reporting those shared vertices as crossings.
                    if (ed1 != ed2 && index2 != index1 + 1 && index2 != index1 - 1)
                    {
                        // Also excludes the wraparound pair: first and last edges meet at
                        // PointsList[0]. With 5 edges, pairs (0,4) and (4,0) are skipped.
                        if ((index1 != 0 || index2 != in_Shape1.EdgesList.Count - 1) && (index2 != 0 || index1 != in_Shape1.EdgesList.Count - 1))
                        {
                            REXxyz intersectpt = new REXxyz();
                            if (ed1.IsLineCrossingMe(ed2, out intersectpt))
                            {
                                // Recorded on both edges so the split walk can jump from either
                                // edge to the other.
                                ed1.AddInternalPt(intersectpt);
                                ed2.AddInternalPt(intersectpt);
                                if (!REXGeomEdge.ContainsPoint(intersectpt, ResultPointsList))
                                {
                                    ResultPointsList.Add(new REXxyz(intersectpt));
                                }
                            }
                        }

                    }

                }
            }

            return ResultPointsList;
        }

        /// <summary>
        /// Makes shape 2 run the same way round as shape 1 by reversing shape 2's points; shape 1
        /// is never changed.
        /// </summary>
        private static void SetSameOrient(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            if (in_Shape1.GetOrient() != in_Shape2.GetOrient())
            {
                in_Shape2.ReversePoints();
            }

        }
        /// <summary>
        /// Reverses shape 2 when both run the same way, so they end up opposite.
        /// </summary>
        private static void SetOpositeOrient(REXGeomShape in_Shape1, REXGeomShape in_Shape2)
        {
            if (in_Shape1.GetOrient() == in_Shape2.GetOrient())
            {
                in_Shape2.ReversePoints();
            }

        }
        /// <summary>
        /// Collects fresh copies of shape 1's vertices that are outside shape 2 (in_outside true)
        /// or inside it (false), in vertex order.
        /// </summary>
        private static List<REXxyz> GetStartPointListOfShape(REXGeomShape in_Shape1, REXGeomShape in_Shape2, bool in_outside)
        {
            int k = 0;

            List<REXxyz> boundryStartPoints_Shape1 = new List<REXxyz>();

            foreach (REXxyz pt in in_Shape1.PointsList)
            {
                bool bi = in_Shape2.IsPointInsideMe(pt);
                if (!bi)
                {
                    if (in_outside)
                    { boundryStartPoints_Shape1.Add(new REXxyz(pt)); }

                }
                if (bi && !in_outside)
                {
                    boundryStartPoints_Shape1.Add(new REXxyz(pt));
                }

                k++;
            }

            return boundryStartPoints_Shape1;
        }

        #region while body For
        /// <summary>
        /// Traces loops that start at vertices from in_ListOfNeeded. The walk follows shape 1
        /// forward until its next crossing, switches to shape 2 there, and follows shape 2 to that
        /// edge's next crossing. It then returns to shape 1 at that point and repeats until the
        /// start vertex comes round again. Loops with more than two points go into
        /// in_ListOfNewShapes. in_ListOfAdded marks points already used, so later starts skip them.
        /// </summary>
        static void IterateThrewEndPoints(REXGeomShape in_Shape1, REXGeomShape in_Shape2, List<REXxyz> in_ListOfAdded, List<REXxyz> in_ListOfNeeded, List<REXGeomShape> in_ListOfNewShapes)
        {
            //Point on A->Old A to next line (A1) go to B->find point om B and go to B1->go to A->find point on A->go to A2....SHape created!!!! ->
            // start from second point (not from source)->until last starting point =comconditions
            //.............................
            //.... Find point on A to wich we can iterate, get that point, set current edge on B for the point, save it reversed to the ending conditions list
            //(as we set later the outer point of B as an start point

            if (in_ListOfNeeded.Count == 0)
            {
                return;
            }
            int counter = 0;
            try
            {
                // Step budget for the breaker: starts times all vertices and crossings of both
                // shapes. With 2 starts, 4 + 4 vertices and 2 + 2 crossings this is 24.
                counter = in_ListOfNeeded.Count * (in_Shape1.PointsList.Count + in_Shape2.PointsList.Count + in_Shape1.GetInternalCount() + in_Shape2.GetInternalCount());
            }
            catch
            {
                counter = int.MaxValue - 100;
            }
            // StepPlus is called on every pass of each of the three nested loops below.
            REXGeomInfiniteLoopBreaker breaker = new REXGeomInfiniteLoopBreaker(counter);
            while (true)
            {
                breaker.StepPlus();
                int k = -1;
                int j = -1;
                // Null once every needed start point is already on a traced loop, which is the
                // only normal exit.
                REXxyz pt = GetNotExistingPointOnList(in_ListOfNeeded, in_ListOfAdded);

                if (pt == null)
                {
                    return;
                }
                List<REXxyz> target = new List<REXxyz>();
                // Loops start at a vertex, so the cursor goes to the edge that starts there.
                in_Shape1.SetCurrentEdgeOfStartPoint(pt);
                target.Add(new REXxyz(pt));
                in_ListOfAdded.Add(new REXxyz(pt));
                double[] boudrypointcoords = pt.getDblArray();
                while (true)
                {
                    breaker.StepPlus();
                    // No crossing left after k on this shape 1 edge: the walk reaches the edge
                    // end, closing at the start vertex or appending the end and moving on.
                    if (in_Shape1.CurrentEdge.InternalPoints.Count - 1 <= k)
                    {//if all checked
                        // The loop closes when shape 1 returns to the vertex it started from.
                        if (REXGeomUtilityBase.CheckTheSamePoint(in_Shape1.CurrentEdge.End.getDblArray(), boudrypointcoords))
                        {
                            break;  // safty close
                        }
                        else
                        {
                            if (!REXGeomEdge.ContainsPoint(in_Shape1.CurrentEdge.End, target))
                            {
                                in_ListOfAdded.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                                target.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                            }
                            in_Shape1.MoveNextEdge();
                            k = -1;
                        }
                    }
                    else
                    {
                        // Next crossing on shape 1; the walk switches to shape 2 here.
                        REXxyz op = in_Shape1.CurrentEdge.InternalPoints[k + 1];
                        // Puts shape 2's cursor on the edge holding op, preferring an edge where
                        // op is not an end point.
                        in_Shape2.SetCurrentEdgeOfIntPoint(op);

                        if (!REXGeomEdge.ContainsPoint(op, target))
                        {
                            target.Add(new REXxyz(op));
                            in_ListOfAdded.Add(new REXxyz(op));
                        }
                        // Position of op on the shape 2 edge; the walk continues after it.
                        j = in_Shape2.CurrentEdge.GetIndexOfInternalPt(op);
                        bool CloseTheIterate = false;

                        // Walks shape 2 forward, appending its vertices, until an edge with a
                        // crossing after j is found.
                        while (true)
                        {
                            breaker.StepPlus();
                            // A later crossing on this shape 2 edge is where the walk returns to
                            // shape 1.
                            if (in_Shape2.CurrentEdge.InternalPoints.Count - 1 > j)
                            {
                                break;
                            }
                            // Reaching the start vertex along shape 2 also closes the loop.
                            if (REXGeomUtilityBase.CheckTheSamePoint(in_Shape2.CurrentEdge.End.getDblArray(), boudrypointcoords))
                            {
                                CloseTheIterate = true; // safty close
                                break;
                            }
                            if (!REXGeomEdge.ContainsPoint(in_Shape2.CurrentEdge.End, target))
                            {
                                target.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                                in_ListOfAdded.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                            }
                            in_Shape2.MoveNextEdge();
                            j = -1;
                        }
                        // FinishPoint is the next crossing on shape 2, the point where the walk
                        // goes back to shape 1.
                        if (!CloseTheIterate)
                        {
                            REXxyz FinishPoint = in_Shape2.CurrentEdge.InternalPoints[j + 1];
                            // If the current shape 2 edge ends at the start point, the trace
                            // closes here without adding FinishPoint or returning to shape 1.
                            if (!REXGeomUtilityBase.CheckTheSamePoint(in_Shape2.CurrentEdge.End.getDblArray(), boudrypointcoords))
                            {
                                if (!REXGeomEdge.ContainsPoint(FinishPoint, target))
                                {
                                    in_ListOfAdded.Add(new REXxyz(FinishPoint));
                                    target.Add(new REXxyz(FinishPoint));
                                }

                                // Back on shape 1 at the same crossing; k is its index there, so
                                // the outer loop resumes after it.
                                in_Shape1.SetCurrentEdgeOfIntPoint(FinishPoint);
                                k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(FinishPoint);
                            }
                            else
                            {
                                CloseTheIterate = true;
                            }
                        }

                        if (CloseTheIterate)
                        {
                            break;
                        }
                    }
                }

                // Traces with one or two points enclose no area and are dropped.
                if (target.Count > 2)
                {
                    in_ListOfNewShapes.Add(new REXGeomShape(target));
                }
            }

        }
        /// <summary>
        /// Difference tracing that starts at crossing points instead of vertices. It alternates
        /// between shape 1 and the reversed shape 2 at each crossing, appending vertices on the
        /// way. It closes when a crossing equal to the start is met again on shape 1, or when the
        /// next shape 2 crossing is the start.
        /// </summary>
        static void IterateThrewInternalPoints4Substract(REXGeomShape in_Shape1, REXGeomShape in_Shape2, List<REXxyz> in_ListOfAdded, List<REXxyz> in_ListOfNeeded, List<REXGeomShape> in_ListOfNewShapes)//in_Shape1-from outside in_Shape2-substract
        {
            //Point on A->Old A to next line (A1) go to B->find point om B and go to B1->go to A->find point on A->go to A2....SHape created!!!! ->
            // start from second point (not from source)->until last starting point =comconditions
            //.............................
            //.... Find point on A to wich we can iterate, get that point, set current edge on B for the point, save it reversed to the ending conditions list
            //(as we set later the outer point of B as an start point

            if (in_ListOfNeeded.Count == 0)
            {
                return;
            }
            int counter = 0;
            try
            {
                counter = in_ListOfNeeded.Count * (in_Shape1.PointsList.Count + in_Shape2.PointsList.Count + in_Shape1.GetInternalCount() + in_Shape2.GetInternalCount());
            }
            catch
            {
                counter = int.MaxValue - 100;
            }
            REXGeomInfiniteLoopBreaker breaker = new REXGeomInfiniteLoopBreaker(counter);
            while (true)
            {
                breaker.StepPlus();
                int k = -1;
                int j = -1;
                REXxyz pt = GetNotExistingPointOnList(in_ListOfNeeded, in_ListOfAdded);
                if (pt == null)
                {
                    return;
                }
                List<REXxyz> target = new List<REXxyz>();
                // The start point is a crossing, so the cursor goes to the shape 1 edge holding it
                // as an internal point.
                in_Shape1.SetCurrentEdgeOfIntPoint(pt);
                // One less than the start's index, so the first op read below, at k + 1, is the
                // start point itself and the walk switches to shape 2 immediately.
                k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(pt);
                // A value below -1 is raised to -1 so InternalPoints[k + 1] is never read at a
                // negative index.
                k--;
                if (k < -1)
                {
                    k = -1;
                }
                target.Add(new REXxyz(pt));
                in_ListOfAdded.Add(new REXxyz(pt));
                double[] boudrypointcoords = pt.getDblArray();
                while (true)
                {
                    breaker.StepPlus();
                    if (in_Shape1.CurrentEdge.InternalPoints.Count - 1 <= k)
                    {//if all checked

                        if (!REXGeomEdge.ContainsPoint(in_Shape1.CurrentEdge.End, target))
                        {
                            in_ListOfAdded.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                            target.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                        }
                        in_Shape1.MoveNextEdge();
                        k = -1;

                    }
                    else
                    {
                        REXxyz op = in_Shape1.CurrentEdge.InternalPoints[k + 1];
                        // The start point appears again on shape 1; it closes the loop only once
                        // something beyond the start has been added, so the first read of the
                        // start does not.
                        if (REXGeomUtilityBase.CheckTheSamePoint(op.getDblArray(), boudrypointcoords))
                        {
                            if (target.Count != 1)
                            {
                                break;  // safty close
                            }

                        }
                        // Switches to shape 2 at this crossing.
                        in_Shape2.SetCurrentEdgeOfIntPoint(op);

                        if (!REXGeomEdge.ContainsPoint(op, target))
                        {
                            target.Add(new REXxyz(op));
                            in_ListOfAdded.Add(new REXxyz(op));
                        }
                        j = in_Shape2.CurrentEdge.GetIndexOfInternalPt(op);

                        bool CloseTheIterate = false;
                        // Walks shape 2 forward, appending its vertices, until an edge with a
                        // crossing after j is reached; unlike IterateThrewEndPoints, this walk
                        // does not close at an edge end.
                        while (true)
                        {
                            breaker.StepPlus();
                            if (in_Shape2.CurrentEdge.InternalPoints.Count - 1 > j)
                            {
                                break;
                            }
                            if (!REXGeomEdge.ContainsPoint(in_Shape2.CurrentEdge.End, target))
                            {
                                target.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                                in_ListOfAdded.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                            }
                            in_Shape2.MoveNextEdge();
                            j = -1;

                        }

                        // Next crossing on shape 2, where the walk returns to shape 1.
                        REXxyz FinishPoint = in_Shape2.CurrentEdge.InternalPoints[j + 1];
                        // Meeting the start point on shape 2 closes the loop; otherwise the walk
                        // resumes on shape 1 just after FinishPoint.
                        if (!REXGeomUtilityBase.CheckTheSamePoint(FinishPoint.getDblArray(), boudrypointcoords))
                        {
                            if (!REXGeomEdge.ContainsPoint(FinishPoint, target))
                            {
                                in_ListOfAdded.Add(new REXxyz(FinishPoint));
                                target.Add(new REXxyz(FinishPoint));
                            }

                            // k becomes FinishPoint's index on its shape 1 edge, so the outer loop
                            // continues from the crossing after it.
                            in_Shape1.SetCurrentEdgeOfIntPoint(FinishPoint);
                            k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(FinishPoint);
                        }
                        else
                        {
                            CloseTheIterate = true;
                        }
                        if (CloseTheIterate)
                        {
                            break;
                        }
                    }
                }

                if (target.Count > 2)
                {
                    in_ListOfNewShapes.Add(new REXGeomShape(target));
                }
            }

        }
        /// <summary>
        /// Intersection tracing from crossing points. At each crossing it probes just ahead along
        /// the current shape. If the probe is strictly inside the other shape, the walk stays on
        /// the current shape; otherwise it switches. Only boundary stretches lying inside both
        /// shapes are followed. Repeats are checked with ContainLastPoint here rather than
        /// ContainsPoint, and the start point is never appended again as an edge end.
        /// </summary>
        static void IterateThrewInternalPoints4Product(REXGeomShape in_Shape1, REXGeomShape in_Shape2, List<REXxyz> in_ListOfAdded, List<REXxyz> in_ListOfNeeded, List<REXGeomShape> in_ListOfNewShapes)
        {
            //Point on A->Old A to next line (A1) go to B->find point om B and go to B1->go to A->find point on A->go to A2....SHape created!!!! ->
            // start from second point (not from source)->until last starting point =comconditions
            //.............................
            //.... Find point on A to wich we can iterate, get that point, set current edge on B for the point, save it reversed to the ending conditions list
            //(as we set later the outer point of B as an start point

            if (in_ListOfNeeded.Count == 0)
            {
                return;
            }
            int counter = 0;
            try
            {
                counter = in_ListOfNeeded.Count * (in_Shape1.PointsList.Count + in_Shape2.PointsList.Count + in_Shape1.GetInternalCount() + in_Shape2.GetInternalCount());
            }
            catch
            {
                counter = int.MaxValue - 100;
            }
            REXGeomInfiniteLoopBreaker breaker = new REXGeomInfiniteLoopBreaker(counter);
            while (true)
            {
                breaker.StepPlus();
                int k = -1;
                int j = -1;
                REXxyz pt = GetNotExistingPointOnList(in_ListOfNeeded, in_ListOfAdded);

                if (pt == null)
                {
                    return;
                }
                List<REXxyz> target = new List<REXxyz>();
                in_Shape1.SetCurrentEdgeOfIntPoint(pt);
                k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(pt);
                k--;
                if (k < -1)
                {
                    k = -1;
                }
                target.Add(new REXxyz(pt));
                in_ListOfAdded.Add(new REXxyz(pt));
                double[] boudrypointcoords = pt.getDblArray();
                while (true)
                {
                    breaker.StepPlus();
                    if (in_Shape1.CurrentEdge.InternalPoints.Count - 1 <= k)
                    {//if all checked
                        // Appends the shape 1 edge end unless ContainLastPoint reports it or it is
                        // the start point, then moves to the next edge.
                        if (!REXGeomEdge.ContainLastPoint(in_Shape1.CurrentEdge.End, target) && !REXGeomUtilityBase.CheckTheSamePoint(boudrypointcoords, in_Shape1.CurrentEdge.End.getDblArray()))
                        {
                            in_ListOfAdded.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                            target.Add(new REXxyz(in_Shape1.CurrentEdge.End));
                        }
                        in_Shape1.MoveNextEdge();
                        k = -1;

                    }
                    else
                    {

                        REXxyz op = in_Shape1.CurrentEdge.InternalPoints[k + 1];
                        if (REXGeomUtilityBase.CheckTheSamePoint(op.getDblArray(), boudrypointcoords))
                        {
                            if (target.Count != 1)
                            {
                                break;  // safty close
                            }

                        }
                        REXGeomEdge CurrentEdge;
                        // If op is this edge's end, the probe goes on the following edge;
                        // GetEdgeOfIndex wraps past the last edge to edge 0.
                        if (in_Shape1.CurrentEdge.IsEndPoint(op))
                        {
                            CurrentEdge = in_Shape1.GetEdgeOfIndex(in_Shape1.CurrentEdIndex + 1);
                        }
                        else { CurrentEdge = in_Shape1.CurrentEdge; }
                        // Probe a dx step ahead of op along the edge the walk would follow on
                        // shape 1.
                        REXxyz pi = CurrentEdge.GetIntPoint(dx, op);
                        // A probe strictly inside shape 2 (inside and not on its boundary) means
                        // shape 1 keeps running through the overlap, so the walk stays on shape 1.
                        if (in_Shape2.IsPointInsideMe(pi) && !in_Shape2.IsPointOnline(pi))
                        {
                            if (!REXGeomEdge.ContainLastPoint(op, target))
                            {
                                target.Add(new REXxyz(op));
                                in_ListOfAdded.Add(new REXxyz(op));

                            }
                            // Steps past op on the same shape 1 edge.
                            k++;
                        }
                        else
                        {
                            // Otherwise shape 1 leaves the overlap here, and the walk switches to
                            // shape 2 at op.
                            in_Shape2.SetCurrentEdgeOfIntPoint(op);
                            if (!REXGeomEdge.ContainLastPoint(op, target))
                            {
                                target.Add(new REXxyz(op));
                                in_ListOfAdded.Add(new REXxyz(op));

                            }

                            j = in_Shape2.CurrentEdge.GetIndexOfInternalPt(op);

                            bool CloseTheIterate = false;
                            REXxyz FinishPoint;
                            while (true)
                            {
                                breaker.StepPlus();
                                // No crossing left on this shape 2 edge: appends its end unless it
                                // repeats or is the start, then moves on.
                                if (in_Shape2.CurrentEdge.InternalPoints.Count - 1 <= j)
                                {
                                    if (!REXGeomEdge.ContainLastPoint(in_Shape2.CurrentEdge.End, target) && !REXGeomUtilityBase.CheckTheSamePoint(boudrypointcoords, in_Shape2.CurrentEdge.End.getDblArray()))
                                    {
                                        target.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                                        in_ListOfAdded.Add(new REXxyz(in_Shape2.CurrentEdge.End));
                                    }
                                    in_Shape2.MoveNextEdge();
                                    j = -1;

                                }
                                else
                                {
                                    // Next crossing on shape 2; reaching the start point here
                                    // closes the loop.
                                    FinishPoint = in_Shape2.CurrentEdge.InternalPoints[j + 1];
                                    if (REXGeomUtilityBase.CheckTheSamePoint(FinishPoint.getDblArray(), boudrypointcoords))
                                    {
                                        CloseTheIterate = true;
                                        break;
                                    }

                                    if (!REXGeomEdge.ContainLastPoint(FinishPoint, target))
                                    {
                                        in_ListOfAdded.Add(new REXxyz(FinishPoint));
                                        target.Add(new REXxyz(FinishPoint));
                                    }

                                    // Same next-edge choice as on shape 1, for a crossing at the
                                    // edge's end.
                                    if (in_Shape2.CurrentEdge.IsEndPoint(FinishPoint))
                                    {
                                        CurrentEdge = in_Shape2.GetEdgeOfIndex(in_Shape2.CurrentEdIndex + 1);
                                    }
                                    else { CurrentEdge = in_Shape2.CurrentEdge; }
                                    REXxyz pif = CurrentEdge.GetIntPoint(dx, FinishPoint);
                                    // Inside shape 1, shape 2's boundary is still part of the
                                    // overlap, so the walk stays on shape 2; otherwise it breaks
                                    // out to return to shape 1 at FinishPoint.
                                    if (in_Shape1.IsPointInsideMe(pif) && !in_Shape1.IsPointOnline(pif))
                                    {
                                        j++;
                                    }
                                    else { break; }
                                }
                            }

                            if (CloseTheIterate)
                            {
                                break;
                            }

                            // Shape 1 resumes at FinishPoint; k is its index there, so the next
                            // read is the crossing after it.
                            in_Shape1.SetCurrentEdgeOfIntPoint(FinishPoint);
                            k = in_Shape1.CurrentEdge.GetIndexOfInternalPt(FinishPoint);
                        }
                    }
                }

                if (target.Count > 2)
                {
                    in_ListOfNewShapes.Add(new REXGeomShape(target));
                }
            }

        }
        #endregion
        /// <summary>
        /// Subtracts one shape from each shape in the list and collects the pieces. Cases signalled
        /// by exceptions are handled per shape, so one failure does not stop the rest.
        /// </summary>
        static List<REXGeomShape> SubstractShapeFromList(List<REXGeomShape> in_shapeList, REXGeomShape in_shape2substract)
        {
            List<REXGeomShape> shapelist_to_return = new List<REXGeomShape>();

            List<REXGeomShape> subbedShape;
            foreach (REXGeomShape sh1 in in_shapeList)
            {
                try
                {
                    subbedShape = SubstractShapes(sh1, in_shape2substract);
                    shapelist_to_return.AddRange(subbedShape);

                }
                catch (ExceptionGeomAnalyzer e)
                {
                    // The code decides what survives of sh1 when no pieces were traced.
                    switch (e.error)
                    {
                        case EGeomResult.Shape2inShape1:
                        case EGeomResult.SeparateShapes:
                            // sh1 is kept as a new shape built on its own point list, which
                            // rebuilds its edges and drops leftover internal points.
                            shapelist_to_return.Add(new REXGeomShape(sh1.PointsList));
                            break;
                        // sh1 lies wholly inside the shape being removed, so nothing of it
                        // remains.
                        case EGeomResult.Shape1inShape2:
                            break;
                    }
                    continue;
                }

            }

            return shapelist_to_return;

        }
        /// <summary>
        /// First source point not yet in dest, as tested by ContainsPoint, returned as a new
        /// REXxyz. Null when every source point is present, which the tracing loops use as their
        /// end condition.
        /// </summary>
        static REXxyz GetNotExistingPointOnList(List<REXxyz> in_source, List<REXxyz> in_dest)
        {
            foreach (REXxyz pt in in_source)
            {
                if (!REXGeomEdge.ContainsPoint(pt, in_dest))
                {
                    return new REXxyz(pt);
                }
            }
            return null;
        }
        #endregion
    }


}
