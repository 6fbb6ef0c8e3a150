// Stand-in for the BIM host's API: how the stand-in computes the geometry and the analytical model of an
// element, which the host computes itself. Each kind of element is a prism built from the element's
// location and the section parameters that a model file gives it:
//   beam or brace (FamilyInstance on a LocationCurve): type parameters "b" (width) and "h" (height), the
//     section centred on the location line (an I where the type gives "tf" and "tw" as well, also for a column);
//   column (FamilyInstance, StructuralType.Column, on a LocationPoint): type parameters "b" (along X) and
//     "h" (along Y) turned by the point's rotation, from the base level + FAMILY_BASE_LEVEL_OFFSET_PARAM up
//     to the top level + FAMILY_TOP_LEVEL_OFFSET_PARAM (levels by FAMILY_BASE_LEVEL_PARAM and
//     FAMILY_TOP_LEVEL_PARAM);
//   footing (FamilyInstance, StructuralType.Footing): STRUCTURAL_FOUNDATION_WIDTH (X),
//     STRUCTURAL_FOUNDATION_LENGTH (Y) and STRUCTURAL_FOUNDATION_THICKNESS, its top at the point;
//   wall (on a LocationCurve line): WallType.Width, WALL_USER_HEIGHT_PARAM from its level + WALL_BASE_OFFSET;
//   floor: its Profile, thickness from its type's compound structure, its top at its level +
//     FLOOR_HEIGHTABOVELEVEL_PARAM.
// A parameter is read from the instance first, then from its type. Without the data: no solid.
// The geometry of a family instance is its axis line (in model coordinates) and a GeometryInstance: the
// solid in the instance's own coordinates (X along a beam; X along "b", Z up for a column or footing)
// and the transform that places it. A wall's geometry is its base line and its solid; a floor's its solid.
// The analytical model, where the model gives none: the axis of a beam, brace or column, the point of a
// footing, the outline of a wall (its base line, up by its height and back; the base line alone without a
// height), the top boundary of a floor.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    internal static class ElementGeometry
    {
        /// <summary>A prism in local coordinates and the transform that places it.</summary>
        private class Prism
        {
            public Transform Placement;
            public List<XYZ> Section;
            public XYZ Path;
            public XYZ AxisStart;
            public XYZ AxisEnd;
        }

        internal static GeometryElement GeometryOf(Element element)
        {
            GeometryElement geometry = new GeometryElement();
            if (element is FamilyInstance)
            {
                Prism p = InstancePrism((FamilyInstance)element);
                if (p == null) return geometry;
                geometry.Objects.Append(new Line(p.Placement.OfPoint(p.AxisStart), p.Placement.OfPoint(p.AxisEnd), true));
                GeometryElement symbol = new GeometryElement();
                symbol.Objects.Append(Solid.Prism(Oriented(p.Section, p.Path), p.Path));
                geometry.Objects.Append(new GeometryInstance(symbol, p.Placement));
            }
            else if (element is Wall)
            {
                Wall wall = (Wall)element;
                Solid solid = WallSolid(wall);
                if (solid == null) return geometry;
                geometry.Objects.Append(WallBaseLine(wall));
                geometry.Objects.Append(solid);
            }
            else if (element is Floor)
            {
                Solid solid = FloorSolid((Floor)element);
                if (solid != null) geometry.Objects.Append(solid);
            }
            return geometry;
        }

        internal static AnalyticalModel AnalyticalModelOf(Element element)
        {
            FamilyInstance instance = element as FamilyInstance;
            if (instance != null)
            {
                if (instance.StructuralType == StructuralType.NonStructural) return null;
                Prism p = InstancePrism(instance);
                if (p != null && instance.StructuralType == StructuralType.Footing) return new AnalyticalModel(p.Placement.Origin);
                if (p != null) return new AnalyticalModel(new Curve[] { new Line(p.Placement.OfPoint(p.AxisStart), p.Placement.OfPoint(p.AxisEnd), true) });
                LocationCurve lc = instance.Location as LocationCurve;
                if (lc != null) return new AnalyticalModel(new[] { lc.Curve });
                LocationPoint lp = instance.Location as LocationPoint;
                if (lp != null && instance.StructuralType == StructuralType.Column) // a column's axis between its levels, also without its sizes
                {
                    double bottom = LevelHeight(instance, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM);
                    double top = LevelHeight(instance, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM);
                    if (top > bottom) return new AnalyticalModel(new Curve[] { new Line(new XYZ(lp.Point.X, lp.Point.Y, bottom), new XYZ(lp.Point.X, lp.Point.Y, top), true) });
                }
                return lp == null ? null : new AnalyticalModel(lp.Point);
            }
            if (element is Wall)
            {
                Line line = WallBaseLine((Wall)element);
                if (line == null) return null;
                double? height = Value(element, BuiltInParameter.WALL_USER_HEIGHT_PARAM, null);
                if (height == null || height.Value <= 0) return new AnalyticalModel(new Curve[] { line });
                XYZ s = line.get_EndPoint(0), e = line.get_EndPoint(1), up = new XYZ(0, 0, height.Value);
                return new AnalyticalModel(new Curve[] { line, new Line(e, e + up, true), new Line(e + up, s + up, true), new Line(s + up, s, true) });
            }
            Floor floor = element as Floor;
            if (floor != null && floor.Profile != null)
            {
                double top = FloorTop(floor);
                List<Curve> curves = new List<Curve>();
                foreach (Curve c in floor.Profile)
                    curves.Add(c.CreateTransformed(Transform.get_Translation(new XYZ(0, 0, top - c.get_EndPoint(0).Z))));
                return new AnalyticalModel(curves);
            }
            return null;
        }

        private static double? Value(Element element, BuiltInParameter builtIn, string name)
        {
            for (Element e = element; e != null; e = e == element ? element.ObjectType : null)
            {
                Parameter p = builtIn != BuiltInParameter.INVALID ? e.get_Parameter(builtIn) : null;
                if (p == null && name != null) p = e.get_Parameter(name);
                if (p != null && p.HasValue && (p.StorageType == StorageType.Double || p.StorageType == StorageType.Integer)) return p.AsDouble();
            }
            return null;
        }

        /// <summary>The elevation of a column's end: its level's plus the end's offset.</summary>
        private static double LevelHeight(Element element, BuiltInParameter levelParameter, BuiltInParameter offsetParameter)
        {
            return LevelElevation(element, levelParameter) + (Value(element, offsetParameter, null) ?? 0.0);
        }

        private static double LevelElevation(Element element, BuiltInParameter levelParameter)
        {
            Parameter p = element.get_Parameter(levelParameter);
            Level level = p != null && element.Document != null ? element.Document.get_Element(p.AsElementId()) as Level : null;
            if (level == null) level = element.Level;
            return level == null ? 0.0 : level.Elevation;
        }

        /// <summary>The section turned counter-clockwise as seen from the tip of the path.</summary>
        private static List<XYZ> Oriented(List<XYZ> section, XYZ path)
        {
            List<XYZ> result = new List<XYZ>(section);
            XYZ n = XYZ.Zero;
            for (int i = 0; i < result.Count; i++) n = n + result[i].CrossProduct(result[(i + 1) % result.Count]);
            if (n.DotProduct(path) < 0) result.Reverse();
            return result;
        }

        /// <summary>
        /// The section of a beam, brace or column around its axis: an I (flanges "b" wide, "h" deep) where
        /// the type gives flange and web thicknesses "tf" and "tw", the b x h rectangle otherwise.
        /// </summary>
        private static List<XYZ> Profile(Element instance, XYZ u, XYZ v, double width, double height)
        {
            double? tf = Value(instance, BuiltInParameter.INVALID, "tf");
            double? tw = Value(instance, BuiltInParameter.INVALID, "tw");
            if (tf == null || tw == null || tw.Value <= 0 || tw.Value >= width || tf.Value <= 0 || 2 * tf.Value >= height)
                return Rectangle(XYZ.Zero, u, v, width, height);
            double x = width / 2, y = height / 2, w = tw.Value / 2, f = y - tf.Value;
            double[] corners = { -x, -y, x, -y, x, -f, w, -f, w, f, x, f, x, y, -x, y, -x, f, -w, f, -w, -f, -x, -f };
            List<XYZ> points = new List<XYZ>();
            for (int i = 0; i < corners.Length; i += 2)
                points.Add(u * corners[i] + v * corners[i + 1]);
            return points;
        }

        private static List<XYZ> Rectangle(XYZ center, XYZ u, XYZ v, double width, double height)
        {
            XYZ a = u * (width / 2), b = v * (height / 2);
            return new List<XYZ> { center - a - b, center + a - b, center + a + b, center - a + b };
        }

        private static Transform Frame(XYZ origin, XYZ x, XYZ y)
        {
            Transform t = new Transform();
            t.Origin = origin;
            t.BasisX = x;
            t.BasisY = y;
            t.BasisZ = x.CrossProduct(y);
            return t;
        }

        private static Prism InstancePrism(FamilyInstance instance)
        {
            LocationCurve lc = instance.Location as LocationCurve;
            if (lc != null) return BeamPrism(instance, lc.Curve as Line);
            LocationPoint lp = instance.Location as LocationPoint;
            if (lp == null) return null;
            return instance.StructuralType == StructuralType.Footing ? FootingPrism(instance, lp) : ColumnPrism(instance, lp);
        }

        private static Prism BeamPrism(FamilyInstance instance, Line line)
        {
            double? b = Value(instance, BuiltInParameter.INVALID, "b");
            double? h = Value(instance, BuiltInParameter.INVALID, "h");
            if (b == null || h == null || line == null || line.Length == 0) return null;
            XYZ x = line.Direction;
            XYZ y = Math.Abs(x.Z) > 1 - 1e-9 ? XYZ.BasisY : XYZ.BasisZ.CrossProduct(x).Normalize();
            return new Prism
            {
                Placement = Frame(line.get_EndPoint(0), x, y),
                Section = Profile(instance, XYZ.BasisY, XYZ.BasisZ, b.Value, h.Value),
                Path = new XYZ(line.Length, 0, 0),
                AxisStart = XYZ.Zero,
                AxisEnd = new XYZ(line.Length, 0, 0)
            };
        }

        private static Prism ColumnPrism(FamilyInstance instance, LocationPoint point)
        {
            double? b = Value(instance, BuiltInParameter.INVALID, "b");
            double? h = Value(instance, BuiltInParameter.INVALID, "h");
            if (b == null || h == null) return null;
            double bottom = LevelHeight(instance, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM);
            double top = LevelHeight(instance, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM);
            if (top <= bottom) return null;
            XYZ x = new XYZ(Math.Cos(point.Rotation), Math.Sin(point.Rotation), 0);
            return new Prism
            {
                Placement = Frame(new XYZ(point.Point.X, point.Point.Y, bottom), x, XYZ.BasisZ.CrossProduct(x)),
                Section = Profile(instance, XYZ.BasisX, XYZ.BasisY, b.Value, h.Value),
                Path = new XYZ(0, 0, top - bottom),
                AxisStart = XYZ.Zero,
                AxisEnd = new XYZ(0, 0, top - bottom)
            };
        }

        private static Prism FootingPrism(FamilyInstance instance, LocationPoint point)
        {
            double? w = Value(instance, BuiltInParameter.STRUCTURAL_FOUNDATION_WIDTH, null);
            double? l = Value(instance, BuiltInParameter.STRUCTURAL_FOUNDATION_LENGTH, null);
            double? t = Value(instance, BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS, null);
            if (w == null || l == null || t == null) return null;
            XYZ x = new XYZ(Math.Cos(point.Rotation), Math.Sin(point.Rotation), 0);
            return new Prism
            {
                Placement = Frame(point.Point, x, XYZ.BasisZ.CrossProduct(x)),
                Section = Rectangle(new XYZ(0, 0, -t.Value), XYZ.BasisX, XYZ.BasisY, w.Value, l.Value),
                Path = new XYZ(0, 0, t.Value),
                AxisStart = new XYZ(0, 0, -t.Value),
                AxisEnd = XYZ.Zero
            };
        }

        private static double WallBottom(Wall wall)
        {
            return (wall.Level == null ? 0.0 : wall.Level.Elevation) + (Value(wall, BuiltInParameter.WALL_BASE_OFFSET, null) ?? 0.0);
        }

        private static Line WallBaseLine(Wall wall)
        {
            LocationCurve location = wall.Location as LocationCurve;
            Line line = location == null ? null : location.Curve as Line;
            if (line == null) return null;
            double z = WallBottom(wall);
            XYZ s = line.get_EndPoint(0), e = line.get_EndPoint(1);
            return new Line(new XYZ(s.X, s.Y, z), new XYZ(e.X, e.Y, z), true);
        }

        private static Solid WallSolid(Wall wall)
        {
            Line line = WallBaseLine(wall);
            double? height = Value(wall, BuiltInParameter.WALL_USER_HEIGHT_PARAM, null);
            if (line == null || height == null || wall.Width <= 0 || line.Length == 0) return null;
            XYZ s = line.get_EndPoint(0), e = line.get_EndPoint(1);
            XYZ y = XYZ.BasisZ.CrossProduct(line.Direction) * (wall.Width / 2);
            XYZ path = new XYZ(0, 0, height.Value);
            return Solid.Prism(Oriented(new List<XYZ> { s - y, e - y, e + y, s + y }, path), path);
        }

        private static double FloorTop(Floor floor)
        {
            return (floor.Level == null ? 0.0 : floor.Level.Elevation) + (Value(floor, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, null) ?? 0.0);
        }

        private static Solid FloorSolid(Floor floor)
        {
            if (floor.Profile == null || floor.Profile.Size == 0 || floor.FloorType == null) return null;
            double thickness = floor.FloorType.CompoundStructure.Layers.Cast<CompoundStructureLayer>().Sum(l => l.Thickness);
            if (thickness <= 0) return null;
            double bottom = FloorTop(floor) - thickness;
            List<XYZ> polygon = new List<XYZ>();
            foreach (Curve c in floor.Profile)
            {
                IList<XYZ> points = c.Tessellate();
                for (int i = 0; i + 1 < points.Count; i++) polygon.Add(new XYZ(points[i].X, points[i].Y, bottom));
            }
            XYZ path = new XYZ(0, 0, thickness);
            return polygon.Count < 3 ? null : Solid.Prism(Oriented(polygon, path), path);
        }
    }
}
