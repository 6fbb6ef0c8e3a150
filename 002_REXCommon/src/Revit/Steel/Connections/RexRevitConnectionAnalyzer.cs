using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;

namespace REX.Common.Revit.Steel.Connections
{
    /// <summary>
    /// Geometry queries a steel connection factory makes on the host elements it connects: moving
    /// points between an element's local and the global coordinate system, the element's centre line
    /// from its location, the face with a given normal, the element's material, and the coordinate
    /// system of the connection itself.
    /// </summary>
    public class RexRevitConnectionAnalyzer
    {
        /// <summary>
        /// Local coordinate system of an element (its analysed transform) or the global one.
        /// </summary>
        public enum ELCS
        {
            LCS,
            GCS
        }

        private const double Tolerance = 1e-9;

        private ExternalCommandData commandData;

        private TransformDbl connectionLCS = new TransformDbl();

        public RexRevitConnectionAnalyzer(ExternalCommandData commandData)
        {
            this.commandData = commandData;
        }

        /// <summary>
        /// Coordinate system of the connection set by SetConnectionLCS: origin at the connection
        /// point and the three axes of the connection.
        /// </summary>
        public TransformDbl TransformObj
        {
            get { return connectionLCS; }
        }

        /// <summary>
        /// The same point as the host's XYZ.
        /// </summary>
        public static XYZ GetRvtXYZ(REXxyz point)
        {
            return new XYZ(point.x, point.y, point.z);
        }

        /// <summary>
        /// Swaps the two values.
        /// </summary>
        public static void Replace<T>(ref T first, ref T second)
        {
            T swap = first;
            first = second;
            second = swap;
        }

        /// <summary>
        /// Sets the connection coordinate system from its three axes and its origin.
        /// </summary>
        public void SetConnectionLCS(REXxyz dirX, REXxyz dirY, REXxyz dirZ, REXxyz origin)
        {
            TransformDbl lcs = new TransformDbl();
            lcs.BasisX = ToArray(dirX);
            lcs.BasisY = ToArray(dirY);
            lcs.BasisZ = ToArray(dirZ);
            lcs.Origin = origin == null ? new double[] { 0, 0, 0 } : ToArray(origin);
            connectionLCS = lcs;
        }

        /// <summary>
        /// Moves a point between the element's coordinate system and the global one. The element
        /// axes are taken as orthonormal, so going to the local system projects on them.
        /// </summary>
        public REXxyz TransformXYZ(REXElement element, REXxyz point, ELCS from, ELCS to)
        {
            if (from == to || element == null || element.dblTransform == null)
            {
                return new REXxyz(point.x, point.y, point.z);
            }
            TransformDbl t = element.dblTransform;
            if (from == ELCS.LCS)
            {
                return new REXxyz(
                    t.Origin[0] + point.x * t.BasisX[0] + point.y * t.BasisY[0] + point.z * t.BasisZ[0],
                    t.Origin[1] + point.x * t.BasisX[1] + point.y * t.BasisY[1] + point.z * t.BasisZ[1],
                    t.Origin[2] + point.x * t.BasisX[2] + point.y * t.BasisY[2] + point.z * t.BasisZ[2]);
            }
            double dx = point.x - t.Origin[0];
            double dy = point.y - t.Origin[1];
            double dz = point.z - t.Origin[2];
            return new REXxyz(
                dx * t.BasisX[0] + dy * t.BasisX[1] + dz * t.BasisX[2],
                dx * t.BasisY[0] + dy * t.BasisY[1] + dz * t.BasisY[2],
                dx * t.BasisZ[0] + dy * t.BasisZ[1] + dz * t.BasisZ[2]);
        }

        /// <summary>
        /// The centre line of the element: its location line (the location curve, or the analysed
        /// start and end points). start is returned as the point of the line in the plane through
        /// the given start square to the line; end likewise with keepEndPosition, else it is the
        /// location line's end. With bottomFirst the lower point is returned in start. A null start
        /// or end stands for the location line's own end. Returns false when the element has no
        /// location line.
        /// </summary>
        public bool GetGlobalCenterLineLocationBased(FamilyInstance instance, REXElement element, ref REXxyz start, ref REXxyz end, bool bottomFirst, bool keepEndPosition)
        {
            XYZ lineStart = null;
            XYZ lineEnd = null;
            LocationCurve locationCurve = instance == null ? null : instance.Location as LocationCurve;
            if (locationCurve != null && locationCurve.Curve != null)
            {
                lineStart = locationCurve.Curve.GetEndPoint(0);
                lineEnd = locationCurve.Curve.GetEndPoint(1);
            }
            else if (element != null && element.rvtStartPoint != null && element.rvtEndPoint != null)
            {
                lineStart = ToGlobal(element, element.rvtStartPoint);
                lineEnd = ToGlobal(element, element.rvtEndPoint);
            }
            if (lineStart == null || lineEnd == null || lineEnd.Subtract(lineStart).IsZeroLength())
            {
                return false;
            }
            XYZ axis = lineEnd.Subtract(lineStart);
            XYZ unit = axis.Divide(axis.GetLength());
            XYZ newStart = start == null ? lineStart : lineStart.Add(unit.Multiply(new XYZ(start.x, start.y, start.z).Subtract(lineStart).DotProduct(unit)));
            XYZ newEnd = !keepEndPosition || end == null ? lineEnd : lineStart.Add(unit.Multiply(new XYZ(end.x, end.y, end.z).Subtract(lineStart).DotProduct(unit)));
            if (bottomFirst && newEnd.Z < newStart.Z)
            {
                XYZ swap = newStart;
                newStart = newEnd;
                newEnd = swap;
            }
            start = new REXxyz(newStart.X, newStart.Y, newStart.Z);
            end = new REXxyz(newEnd.X, newEnd.Y, newEnd.Z);
            return true;
        }

        /// <summary>
        /// The first planar face of the instance's solids whose normal runs along the given one:
        /// in the same direction when sameDirection is set, either way otherwise. Null when there
        /// is none.
        /// </summary>
        public Face getFaceOfNormal(REXxyz normal, FamilyInstance instance, bool sameDirection)
        {
            if (instance == null || normal == null)
            {
                return null;
            }
            XYZ direction = new XYZ(normal.x, normal.y, normal.z);
            if (direction.IsZeroLength())
            {
                return null;
            }
            direction = direction.Divide(direction.GetLength());
            return FindFace(instance.get_Geometry(new Options()), direction, sameDirection);
        }

        /// <summary>
        /// The structural material of the instance, read from the instance and then from its type.
        /// Null when neither names one.
        /// </summary>
        public Material GetMaterial(FamilyInstance instance)
        {
            if (instance == null || instance.Document == null)
            {
                return null;
            }
            Material material = GetMaterialOf(instance);
            if (material == null && instance.Symbol != null)
            {
                material = GetMaterialOf(instance.Symbol);
            }
            return material;
        }

        /// <summary>
        /// Angle in the plane across the axis from p1 to p2 between the connection's X axis and
        /// the element's local X axis, both projected on that plane; clockwise about the axis is
        /// positive (the turn RotateXY makes by it).
        /// </summary>
        public double GetAngleOfEl(REXxyz p1, REXxyz p2, REXElement element)
        {
            if (element == null || element.dblTransform == null)
            {
                return 0.0;
            }
            XYZ axis = new XYZ(p2.x - p1.x, p2.y - p1.y, p2.z - p1.z);
            axis = axis.IsZeroLength() ? XYZ.BasisZ : axis.Divide(axis.GetLength());
            double[] bx = element.dblTransform.BasisX;
            XYZ local = ProjectOnPlane(new XYZ(bx[0], bx[1], bx[2]), axis);
            XYZ global = ProjectOnPlane(GetRvtXYZ(new REXxyz(connectionLCS.BasisX)), axis);
            if (global.IsZeroLength())
            {
                global = ProjectOnPlane(GetRvtXYZ(new REXxyz(connectionLCS.BasisY)), axis);
            }
            if (local.IsZeroLength() || global.IsZeroLength())
            {
                return 0.0;
            }
            double cos = global.DotProduct(local);
            double sin = axis.DotProduct(local.CrossProduct(global));
            return System.Math.Atan2(sin, cos);
        }

        /// <summary>
        /// Whether the line a1-a2 meets the line b1-b2 (within the geometric tolerance). With
        /// segments set, the meeting point must also lie on both segments.
        /// </summary>
        public bool IsLineCrossingLine(REXxyz a1, REXxyz a2, REXxyz b1, REXxyz b2, bool segments)
        {
            double ta, tb;
            if (!ClosestParameters(a1, a2, b1, b2, out ta, out tb))
            {
                return false;
            }
            REXxyz pa = PointAt(a1, a2, ta);
            REXxyz pb = PointAt(b1, b2, tb);
            if (pa.SubstractVector(pb).GetLength() > REXGeomUtilityBase.Epsilon)
            {
                return false;
            }
            return !segments || (InUnitRange(ta, a1, a2) && InUnitRange(tb, b1, b2));
        }

        /// <summary>
        /// Orders the location line of a member that meets the element so that it starts at the
        /// element: lineStart becomes the end nearer the element's axis (elementStart-elementEnd).
        /// When swapping is allowed (reversed on entry) and the line had to be turned, reversed is
        /// true on return, false otherwise. The points are taken and returned in the system
        /// named by lcs (the element's or the global one). False when the element has no axis or
        /// the line runs along it.
        /// </summary>
        public bool GetLocLineOnProfInterWithEl(REXElement element, ref REXxyz lineStart, ref REXxyz lineEnd, ref REXxyz elementStart, ref REXxyz elementEnd, ref bool reversed, ELCS lcs)
        {
            bool mayReverse = reversed;
            reversed = false;
            if (lineStart == null || lineEnd == null || elementStart == null || elementEnd == null)
            {
                return false;
            }
            REXxyz axis = elementEnd.SubstractVector(elementStart);
            REXxyz line = lineEnd.SubstractVector(lineStart);
            if (axis.GetLength() < Tolerance || line.GetLength() < Tolerance)
            {
                return false;
            }
            if (System.Math.Abs(Dot(axis.GetUnitVector(), line.GetUnitVector())) > 1.0 - Tolerance)
            {
                return false;
            }
            if (mayReverse && DistanceToLine(lineEnd, elementStart, elementEnd) < DistanceToLine(lineStart, elementStart, elementEnd))
            {
                Replace(ref lineStart, ref lineEnd);
                reversed = true;
            }
            return true;
        }

        /// <summary>
        /// The centre line of the element's box along its axis: the element's end points (kept in
        /// its own system), or its location line when it has none, in the system named by lcs.
        /// </summary>
        public void GetCenterBoxLine(REXElement element, ref REXxyz start, ref REXxyz end, ELCS lcs)
        {
            if (element == null)
            {
                return;
            }
            XYZ p1 = element.rvtStartPoint == null ? null : ToGlobal(element, element.rvtStartPoint);
            XYZ p2 = element.rvtEndPoint == null ? null : ToGlobal(element, element.rvtEndPoint);
            LocationCurve locationCurve = element.familyInst == null ? null : element.familyInst.Location as LocationCurve;
            if ((p1 == null || p2 == null) && locationCurve != null && locationCurve.Curve != null)
            {
                p1 = locationCurve.Curve.GetEndPoint(0);
                p2 = locationCurve.Curve.GetEndPoint(1);
            }
            if (p1 == null || p2 == null)
            {
                return;
            }
            start = TransformXYZ(element, new REXxyz(p1.X, p1.Y, p1.Z), ELCS.GCS, lcs);
            end = TransformXYZ(element, new REXxyz(p2.X, p2.Y, p2.Z), ELCS.GCS, lcs);
        }

        /// <summary>
        /// Turns the line start-end, when needed, so that it runs the same way as refStart-refEnd.
        /// </summary>
        public void OrderLineDueToLine(ref REXxyz start, ref REXxyz end, REXxyz refStart, REXxyz refEnd)
        {
            if (start == null || end == null)
            {
                return;
            }
            if (!IsLineOrientedAs(start, end, refStart, refEnd))
            {
                Replace(ref start, ref end);
            }
        }

        /// <summary>
        /// Whether the vector p1-p2 points the same way as p3-p4 (a positive dot product).
        /// </summary>
        public bool IsLineOrientedAs(REXxyz p1, REXxyz p2, REXxyz p3, REXxyz p4)
        {
            return Dot(p2.SubstractVector(p1), p4.SubstractVector(p3)) > 0.0;
        }

        /// <summary>
        /// Angle of the line from start to end in the connection system: its slope out of the
        /// connection's XY plane, counter-clockwise about the connection's X axis positive (0 for
        /// a line along the connection's Y axis).
        /// </summary>
        public double GetAngleOfCurveInConnection(REXxyz start, REXxyz end)
        {
            REXxyz v = end.SubstractVector(start);
            double along = Dot(v, new REXxyz(connectionLCS.BasisY));
            double up = Dot(v, new REXxyz(connectionLCS.BasisZ));
            if (System.Math.Abs(along) < Tolerance && System.Math.Abs(up) < Tolerance)
            {
                return 0.0;
            }
            return System.Math.Atan2(up, along);
        }

        /// <summary>
        /// The outline of the element's section, in the section plane of the axis start-end: x
        /// across the section (its width b), y along its depth h, centred on the axis; an I
        /// outline when the section has flange and web thicknesses, its box otherwise. With
        /// closed the first point is repeated at the end.
        /// </summary>
        public System.Collections.Generic.List<REXxyz> GetProfileInLocalConnection(REXxyz start, REXxyz end, REXElement element, bool closed)
        {
            System.Collections.Generic.List<REXxyz> points = new System.Collections.Generic.List<REXxyz>();
            if (element == null || element.sectionBase == null || element.sectionBase.Dimens == null)
            {
                return points;
            }
            REXSectionDimens d = element.sectionBase.Dimens;
            double hb = d.b / 2.0;
            double hh = d.h / 2.0;
            double tf1 = d.tf;
            double tf2 = d.tf2 > 0.0 ? d.tf2 : d.tf;
            double hw = d.tw / 2.0;
            if (d.tw > 0.0 && tf1 > 0.0 && d.tw < d.b && tf1 + tf2 < d.h)
            {
                points.Add(new REXxyz(-hb, -hh, 0));
                points.Add(new REXxyz(hb, -hh, 0));
                points.Add(new REXxyz(hb, -hh + tf2, 0));
                points.Add(new REXxyz(hw, -hh + tf2, 0));
                points.Add(new REXxyz(hw, hh - tf1, 0));
                points.Add(new REXxyz(hb, hh - tf1, 0));
                points.Add(new REXxyz(hb, hh, 0));
                points.Add(new REXxyz(-hb, hh, 0));
                points.Add(new REXxyz(-hb, hh - tf1, 0));
                points.Add(new REXxyz(-hw, hh - tf1, 0));
                points.Add(new REXxyz(-hw, -hh + tf2, 0));
                points.Add(new REXxyz(-hb, -hh + tf2, 0));
            }
            else
            {
                points.Add(new REXxyz(-hb, -hh, 0));
                points.Add(new REXxyz(hb, -hh, 0));
                points.Add(new REXxyz(hb, hh, 0));
                points.Add(new REXxyz(-hb, hh, 0));
            }
            if (closed)
            {
                points.Add(new REXxyz(points[0]));
            }
            return points;
        }

        /// <summary>
        /// Moves the end of the beam nearer the column onto the column's axis, less restLength
        /// (towards the beam): the beam is cut back, or extended, to meet the column. With both
        /// ends as near, atStart picks the beam's start. False when either has no location line.
        /// </summary>
        public bool CopeAndExtendBeam(bool atStart, double restLength, FamilyInstance beam, FamilyInstance column)
        {
            LocationCurve beamLocation = beam == null ? null : beam.Location as LocationCurve;
            XYZ columnStart, columnEnd;
            if (beamLocation == null || beamLocation.Curve == null || !GetAxis(column, out columnStart, out columnEnd))
            {
                return false;
            }
            XYZ p0 = beamLocation.Curve.GetEndPoint(0);
            XYZ p1 = beamLocation.Curve.GetEndPoint(1);
            REXxyz b0 = new REXxyz(p0.X, p0.Y, p0.Z);
            REXxyz b1 = new REXxyz(p1.X, p1.Y, p1.Z);
            REXxyz c0 = new REXxyz(columnStart.X, columnStart.Y, columnStart.Z);
            REXxyz c1 = new REXxyz(columnEnd.X, columnEnd.Y, columnEnd.Z);
            double tb, tc;
            if (!ClosestParameters(b0, b1, c0, c1, out tb, out tc))
            {
                return false;
            }
            bool moveStart = System.Math.Abs(tb) < System.Math.Abs(1.0 - tb) || (atStart && System.Math.Abs(tb) == System.Math.Abs(1.0 - tb));
            REXxyz meeting = PointAt(b0, b1, tb);
            REXxyz inward = (moveStart ? b1.SubstractVector(b0) : b0.SubstractVector(b1)).GetUnitVector();
            REXxyz newEnd = meeting + inward * restLength;
            XYZ q = new XYZ(newEnd.x, newEnd.y, newEnd.z);
            beamLocation.Curve = NewLine(moveStart ? q : p0, moveStart ? p1 : q);
            return true;
        }

        /// <summary>
        /// Extends the column by length at its upper end (atEnd) or its lower end, along its axis; a
        /// vertical column (on a point between its levels) by its top or base level offset.
        /// </summary>
        public bool ExtendColumn(bool atEnd, double length, FamilyInstance column, REXElement element, ELCS lcs)
        {
            if (column != null && column.Location is LocationPoint)
            {
                Parameter offset = column.get_Parameter(atEnd ? BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM : BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM);
                return offset != null && offset.Set(offset.AsDouble() + (atEnd ? length : -length));
            }
            LocationCurve location = column == null ? null : column.Location as LocationCurve;
            XYZ start, end;
            if (location == null || location.Curve == null || !GetAxis(column, out start, out end))
            {
                return false;
            }
            XYZ p0 = location.Curve.GetEndPoint(0);
            XYZ p1 = location.Curve.GetEndPoint(1);
            XYZ axis = p1.Subtract(p0);
            if (axis.IsZeroLength())
            {
                return false;
            }
            axis = axis.Divide(axis.GetLength());
            bool upperIsEnd = p1.Z >= p0.Z;
            if (atEnd == upperIsEnd)
            {
                p1 = p1.Add(axis.Multiply(length));
            }
            else
            {
                p0 = p0.Subtract(axis.Multiply(length));
            }
            location.Curve = NewLine(p0, p1);
            return true;
        }

        private XYZ ToGlobal(REXElement element, XYZ local)
        {
            REXxyz point = TransformXYZ(element, new REXxyz(local.X, local.Y, local.Z), ELCS.LCS, ELCS.GCS);
            return new XYZ(point.x, point.y, point.z);
        }

        private Line NewLine(XYZ start, XYZ end)
        {
            return commandData.Application.Application.Create.NewLineBound(start, end);
        }

        private static bool GetAxis(FamilyInstance instance, out XYZ start, out XYZ end)
        {
            start = null;
            end = null;
            LocationCurve location = instance == null ? null : instance.Location as LocationCurve;
            if (location == null || location.Curve == null)
            {
                return false;
            }
            start = location.Curve.GetEndPoint(0);
            end = location.Curve.GetEndPoint(1);
            return true;
        }

        private static double Dot(REXxyz a, REXxyz b)
        {
            return a.x * b.x + a.y * b.y + a.z * b.z;
        }

        private static REXxyz PointAt(REXxyz start, REXxyz end, double t)
        {
            return start + end.SubstractVector(start) * t;
        }

        private static bool InUnitRange(double t, REXxyz start, REXxyz end)
        {
            double slack = REXGeomUtilityBase.Epsilon / System.Math.Max(end.SubstractVector(start).GetLength(), Tolerance);
            return t >= -slack && t <= 1.0 + slack;
        }

        private static double DistanceToLine(REXxyz point, REXxyz start, REXxyz end)
        {
            REXxyz axis = end.SubstractVector(start).GetUnitVector();
            REXxyz v = point.SubstractVector(start);
            return v.SubstractVector(axis * Dot(v, axis)).GetLength();
        }

        /// <summary>
        /// Parameters (0 at the start, 1 at the end) of the closest points of two lines; false
        /// when they are parallel.
        /// </summary>
        private static bool ClosestParameters(REXxyz a1, REXxyz a2, REXxyz b1, REXxyz b2, out double ta, out double tb)
        {
            REXxyz u = a2.SubstractVector(a1);
            REXxyz v = b2.SubstractVector(b1);
            REXxyz w = a1.SubstractVector(b1);
            double a = Dot(u, u), b = Dot(u, v), c = Dot(v, v), d = Dot(u, w), e = Dot(v, w);
            double denominator = a * c - b * b;
            ta = 0.0;
            tb = 0.0;
            if (a < Tolerance || c < Tolerance || System.Math.Abs(denominator) < Tolerance * a * c)
            {
                return false;
            }
            ta = (b * e - c * d) / denominator;
            tb = (a * e - b * d) / denominator;
            return true;
        }

        private Face FindFace(GeometryElement geometry, XYZ direction, bool sameDirection)
        {
            if (geometry == null)
            {
                return null;
            }
            foreach (GeometryObject geometryObject in geometry.Objects)
            {
                Solid solid = geometryObject as Solid;
                if (solid != null)
                {
                    foreach (Face face in solid.Faces)
                    {
                        PlanarFace planarFace = face as PlanarFace;
                        if (planarFace == null)
                        {
                            continue;
                        }
                        double dot = planarFace.Normal.DotProduct(direction);
                        if ((sameDirection ? dot : System.Math.Abs(dot)) > 1.0 - Tolerance)
                        {
                            return face;
                        }
                    }
                    continue;
                }
                GeometryInstance geometryInstance = geometryObject as GeometryInstance;
                if (geometryInstance != null)
                {
                    Face face = FindFace(geometryInstance.SymbolGeometry, direction, sameDirection);
                    if (face != null)
                    {
                        return face;
                    }
                }
            }
            return null;
        }

        private static Material GetMaterialOf(Element element)
        {
            Parameter parameter = element.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
            if (parameter == null)
            {
                return null;
            }
            return element.Document.get_Element(parameter.AsElementId()) as Material;
        }

        private static XYZ ProjectOnPlane(XYZ vector, XYZ unitNormal)
        {
            XYZ projected = vector.Subtract(unitNormal.Multiply(vector.DotProduct(unitNormal)));
            double length = projected.GetLength();
            return length < Tolerance ? XYZ.Zero : projected.Divide(length);
        }

        private static double[] ToArray(REXxyz v)
        {
            return new double[] { v.x, v.y, v.z };
        }
    }
}
