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
        /// Runs the centre line of the element along its location line (the location curve, or the
        /// analysed start and end points) through the given points. With keepPlanPosition false
        /// both ends take the position of start across the line, so the result is the line through
        /// start parallel to the location line; with true each point keeps its own. With
        /// bottomFirst the lower end is returned in start. Returns false when the element has no
        /// location line.
        /// </summary>
        public bool GetGlobalCenterLineLocationBased(FamilyInstance instance, REXElement element, ref REXxyz start, ref REXxyz end, bool bottomFirst, bool keepPlanPosition)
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
                lineStart = element.rvtStartPoint;
                lineEnd = element.rvtEndPoint;
            }
            if (lineStart == null || lineEnd == null || lineEnd.Subtract(lineStart).IsZeroLength())
            {
                return false;
            }
            if (bottomFirst && lineEnd.Z < lineStart.Z)
            {
                XYZ swap = lineStart;
                lineStart = lineEnd;
                lineEnd = swap;
            }
            XYZ axis = lineEnd.Subtract(lineStart);
            XYZ unit = axis.Divide(axis.GetLength());
            XYZ startPoint = new XYZ(start.x, start.y, start.z);
            XYZ endPoint = keepPlanPosition ? new XYZ(end.x, end.y, end.z) : startPoint;
            // Each point is slid along the axis onto the level of its end of the location line.
            XYZ newStart = startPoint.Add(unit.Multiply(lineStart.Subtract(startPoint).DotProduct(unit)));
            XYZ newEnd = endPoint.Add(unit.Multiply(lineEnd.Subtract(endPoint).DotProduct(unit)));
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
        /// Angle in the plane across the axis from p1 to p2 between the global X axis and the
        /// element's local X axis, both projected on that plane; counter-clockwise about the axis
        /// is positive.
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
            XYZ global = ProjectOnPlane(XYZ.BasisX, axis);
            if (global.IsZeroLength())
            {
                global = ProjectOnPlane(XYZ.BasisY, axis);
            }
            if (local.IsZeroLength() || global.IsZeroLength())
            {
                return 0.0;
            }
            double cos = global.DotProduct(local);
            double sin = axis.DotProduct(global.CrossProduct(local));
            return System.Math.Atan2(sin, cos);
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
            Parameter parameter = element.get_Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM);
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
