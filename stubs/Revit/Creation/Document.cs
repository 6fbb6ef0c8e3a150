// Stand-in for the BIM host's API: Autodesk.Revit.Creation (the factories that make elements and
// geometry objects); each New... call of a document factory adds the new element to its in-memory
// document, and each New... call of the application factory returns a plain geometry object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.Creation
{
    /// <summary>Makes geometry objects and sets that belong to no document.</summary>
    public class Application
    {
        public Line NewLineBound(XYZ start, XYZ end) { return new Line(start, end, true); }

        public Line NewLineUnbound(XYZ origin, XYZ direction) { return new Line(origin, origin + direction, false); }

        public Line NewLine(XYZ start, XYZ end, bool bound) { return new Line(start, end, bound); }

        /// <summary>The arc from start to end through a point on it.</summary>
        public Arc NewArc(XYZ start, XYZ end, XYZ pointOnArc) { return Arc.ByThreePoints(start, end, pointOnArc); }

        public Arc NewArc(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis)
        {
            return new Arc(center, radius, startAngle, endAngle, xAxis, yAxis);
        }

        public Ellipse NewEllipse(XYZ center, double radiusX, double radiusY, XYZ xAxis, XYZ yAxis, double startParameter, double endParameter)
        {
            return new Ellipse(center, radiusX, radiusY, xAxis, yAxis, startParameter, endParameter);
        }

        public Plane NewPlane(XYZ normal, XYZ origin) { return new Plane(normal, origin); }

        public Plane NewPlane(XYZ xVec, XYZ yVec, XYZ origin) { return new Plane(xVec, yVec, origin); }

        /// <summary>The plane of a closed planar loop of curves.</summary>
        public Plane NewPlane(CurveArray curves)
        {
            List<XYZ> points = new List<XYZ>();
            foreach (Curve c in curves) points.AddRange(c.Tessellate());
            XYZ n = XYZ.Zero;
            for (int i = 0; i < points.Count; i++) n = n + points[i].CrossProduct(points[(i + 1) % points.Count]);
            // Only a loop with fewer than three points or a zero summed normal is rejected here;
            // nothing checks that the points lie on one plane or that the loop closes, both of
            // which Revit requires of the curves.
            if (points.Count < 3 || n.GetLength() < 1e-12) throw new Autodesk.Revit.Exceptions.ArgumentException("The curves do not span a plane.");
            return new Plane(n, points[0]);
        }

        public Options NewGeometryOptions() { return new Options(); }

        public ElementSet NewElementSet() { return new ElementSet(); }

        public CategorySet NewCategorySet() { return new CategorySet(); }

        public CurveArray NewCurveArray() { return new CurveArray(); }

        public InstanceBinding NewInstanceBinding(CategorySet categories) { return new InstanceBinding(categories); }

        public ProjectPosition NewProjectPosition(double eastWest, double northSouth, double elevation, double angle)
        {
            return new ProjectPosition(eastWest, northSouth, elevation, angle);
        }

        public CurveLoopsProfile NewCurveLoopsProfile(CurveArrArray curves) { return new CurveLoopsProfile(curves); }

        public Autodesk.Revit.Collections.Array NewArray() { return new Autodesk.Revit.Collections.Array(); }
    }

    /// <summary>The element factory common to project and family documents.</summary>
    public class ItemFactoryBase
    {
        protected ItemFactoryBase(Autodesk.Revit.DB.Document document) { Document = document; }

        protected Autodesk.Revit.DB.Document Document { get; private set; }

        public SketchPlane NewSketchPlane(Plane plane) { return Document.AddElement(new SketchPlane { Plane = plane }); }

        /// <summary>
        /// The curves are not checked against the sketch plane in this stub, whereas Revit throws
        /// when a curve does not lie in it.
        /// </summary>
        public ModelCurveArray NewModelCurveArray(CurveArray curves, SketchPlane sketchPlane)
        {
            ModelCurveArray result = new ModelCurveArray();
            foreach (Curve c in curves) result.Append(Document.AddElement(new ModelCurve { GeometryCurve = c, SketchPlane = sketchPlane }));
            return result;
        }

        public Group NewGroup(ElementSet elements)
        {
            GroupType type = Document.AddElement(new GroupType { Name = "Group " + (Document.AllElements.OfType<GroupType>().Count() + 1) });
            Group group = new Group { GroupType = type, Name = type.Name };
            foreach (Element e in elements) group.Members.Append(e);
            return Document.AddElement(group);
        }

        /// <summary>
        /// The view argument is ignored in this stub, unlike Revit, where the reference plane is
        /// made for that view.
        /// </summary>
        public ReferencePlane NewReferencePlane2(XYZ bubbleEnd, XYZ freeEnd, XYZ thirdPoint, View view)
        {
            XYZ normal = (freeEnd - bubbleEnd).CrossProduct(thirdPoint - bubbleEnd).Normalize();
            return Document.AddElement(new ReferencePlane { BubbleEnd = bubbleEnd, FreeEnd = freeEnd, Normal = normal });
        }

        protected FamilyInstance Place(FamilyInstance instance, FamilySymbol symbol, Level level, StructuralType type)
        {
            instance.Symbol = symbol;
            instance.Level = level;
            instance.StructuralType = type;
            instance.Category = symbol == null ? null : symbol.Category;
            Structural(instance, level == null ? ElementId.InvalidElementId : level.Id);
            // placed without a facing, a member faces the way the host gives it: a column the plan's
            // y axis turned by its rotation, a beam or brace square to its line in plan
            LocationPoint point = instance.Location as LocationPoint;
            LocationCurve line = instance.Location as LocationCurve;
            if (instance.FacingOrientation == null && point != null)
                instance.FacingOrientation = new XYZ(-Math.Sin(point.Rotation), Math.Cos(point.Rotation), 0);
            else if (instance.FacingOrientation == null && line != null)
            {
                XYZ d = line.Curve.get_EndPoint(1) - line.Curve.get_EndPoint(0);
                double plan = Math.Sqrt(d.X * d.X + d.Y * d.Y);
                instance.FacingOrientation = plan > 1e-9 ? new XYZ(-d.Y / plan, d.X / plan, 0) : new XYZ(0, 1, 0);
            }
            return Document.AddElement(instance);
        }

        /// <summary>
        /// The parameters the host gives a placed structural member, under their names: a column its
        /// base and top level (the level it is placed on) with their offsets, its analytical
        /// projections, cross-section rotation and material; a beam or brace its reference level, end
        /// offsets, justifications, rotation, extensions and material.
        /// </summary>
        private static void Structural(FamilyInstance instance, ElementId level)
        {
            if (instance.StructuralType == StructuralType.Column)
            {
                Add(instance, "Base Level", BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, level);
                Add(instance, "Top Level", BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, level);
                Add(instance, "Base Offset", BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, 0.0);
                Add(instance, "Top Offset", BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, 0.0);
                Add(instance, "Top Vertical Projection", BuiltInParameter.STRUCTURAL_ANALYTICAL_ROD_TOP, ElementId.InvalidElementId);
                Add(instance, "Bottom Vertical Projection", BuiltInParameter.STRUCTURAL_ANALYTICAL_ROD_BOTTOM, ElementId.InvalidElementId);
            }
            else if (instance.StructuralType == StructuralType.Beam || instance.StructuralType == StructuralType.Brace)
            {
                Add(instance, "Reference Level", BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, level);
                if (instance.StructuralType == StructuralType.Beam)
                {
                    Add(instance, "Start Level Offset", BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION, EndOffset(instance, 0));
                    Add(instance, "End Level Offset", BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION, EndOffset(instance, 1));
                    Add(instance, "z-Direction Justification", BuiltInParameter.BEAM_V_JUSTIFICATION, 0);
                    Add(instance, "z-Direction Offset Value", BuiltInParameter.BEAM_V_JUSTIFICATION_OTHER_VALUE, 0.0);
                    Add(instance, "Lateral Justification", BuiltInParameter.BEAM_H_JUSTIFICATION, 0);
                }
                Add(instance, "Start Extension", BuiltInParameter.INVALID, 0.0);
                Add(instance, "End Extension", BuiltInParameter.INVALID, 0.0);
            }
            else
                return;
            Add(instance, "Cross-Section Rotation", BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, 0.0);
            Add(instance, instance.StructuralType == StructuralType.Column ? "Column Material" : "Beam Material", BuiltInParameter.MATERIAL_ID_PARAM, ElementId.InvalidElementId)
                .Definition.ParameterType = ParameterType.Material;
        }

        /// <summary>The height of a placed beam's end above its level, as the host gives it.</summary>
        private static double EndOffset(FamilyInstance instance, int end)
        {
            LocationCurve line = instance.Location as LocationCurve;
            return line == null || instance.Level == null ? 0.0 : line.Curve.get_EndPoint(end).Z - instance.Level.Elevation;
        }

        private static Parameter Add(FamilyInstance instance, string name, BuiltInParameter builtIn, object value)
        {
            Parameter p = instance.AddParameter(new InternalDefinition(name, builtIn), Parameter.StorageOf(value));
            p.SetValue(value);
            return p;
        }

        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, StructuralType structuralType)
        {
            return Place(new FamilyInstance { Location = new LocationPoint(location) }, symbol, null, structuralType);
        }

        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Level level, StructuralType structuralType)
        {
            // a beam or brace is placed on a line (from the point, until the caller sets its line)
            if (structuralType == StructuralType.Beam || structuralType == StructuralType.Brace)
                return Place(new FamilyInstance { Location = new LocationCurve(new Line(location, location, true)) }, symbol, level, structuralType);
            return Place(new FamilyInstance { Location = new LocationPoint(location) }, symbol, level, structuralType);
        }

        public FamilyInstance NewFamilyInstance(Curve curve, FamilySymbol symbol, Level level, StructuralType structuralType)
        {
            // a column placed on a curve is a slanted column
            return Place(new FamilyInstance { Location = new LocationCurve(curve), IsSlantedColumn = structuralType == StructuralType.Column }, symbol, level, structuralType);
        }

        /// <summary>An instance on a face, at a point, its X along the given direction.</summary>
        public FamilyInstance NewFamilyInstance(Face face, XYZ location, XYZ referenceDirection, FamilySymbol symbol)
        {
            // The face is not used, so the instance gets no host in this stub, whereas Revit hosts
            // a face-based instance on that face.
            FamilyInstance instance = new FamilyInstance { Location = new LocationPoint(location), FacingOrientation = referenceDirection };
            return Place(instance, symbol, null, StructuralType.NonStructural);
        }
    }

    /// <summary>Makes the elements of a project document.</summary>
    public partial class Document : ItemFactoryBase
    {
        public Document(Autodesk.Revit.DB.Document document) : base(document) { }

        public Level NewLevel(double elevation)
        {
            int n = Document.AllElements.OfType<Level>().Count() + 1;
            return Document.AddElement(new Level { Elevation = elevation, Name = "Level " + n });
        }

        private T FirstType<T>() where T : ElementType { return Document.AllElements.OfType<T>().FirstOrDefault(); }

        private Category Category(BuiltInCategory category) { return Document.Settings.Categories.get_Item(category); }

        /// <summary>A wall of the document's first wall type on a curve.</summary>
        public Wall NewWall(Curve curve, Level level, bool structural)
        {
            // The first wall type found is used, or null where the document has none, whereas
            // Revit uses the default wall type.
            Wall wall = new Wall { Location = new LocationCurve(curve), Level = level, WallType = FirstType<WallType>(), Category = Category(BuiltInCategory.OST_Walls) };
            if (structural) wall.StructuralUsage = StructuralWallUsage.Bearing;
            return Document.AddElement(wall);
        }

        /// <summary>A floor of the document's first floor type (on its first level) with a boundary.</summary>
        public Floor NewFloor(CurveArray profile, bool structural)
        {
            // The first floor type found is used here, or null where there is none, whereas Revit
            // uses the default floor type.
            return NewFloor(profile, FirstType<FloorType>(), Document.AllElements.OfType<Level>().OrderBy(l => l.Elevation).FirstOrDefault(), structural);
        }

        public Floor NewFloor(CurveArray profile, FloorType floorType, Level level, bool structural)
        {
            Floor floor = new Floor { Profile = profile, FloorType = floorType, Level = level, Category = Category(BuiltInCategory.OST_Floors) };
            floor.StructuralUsage = structural ? SlabFoundationType.Structural : SlabFoundationType.NonStructural;
            return Document.AddElement(floor);
        }

        /// <summary>A sloped floor: the slope arrow (a line) and angle are kept as parameters of no name.</summary>
        public Floor NewSlab(CurveArray profile, Level level, Line slopedArrow, double slope, bool structural)
        {
            Floor floor = NewFloor(profile, FirstType<FloorType>(), level, structural);
            floor.SlopeArrow = slopedArrow;
            floor.Slope = slope;
            return floor;
        }

        public Floor NewFoundationSlab(CurveArray profile, FloorType floorType, Level level, bool structural, XYZ normal)
        {
            // The normal is ignored in this stub, whereas in Revit it must be perpendicular to the
            // profile and decides which side of it the slab is made on.
            Floor floor = NewFloor(profile, floorType, level, structural);
            floor.StructuralUsage = SlabFoundationType.Slab;
            return floor;
        }

        /// <summary>An opening cut in a host element by a boundary.</summary>
        public Opening NewOpening(Element host, CurveArray profile, bool perpendicularFace)
        {
            // perpendicularFace is ignored in this stub, whereas in Revit it chooses between an
            // opening square to the host's face and a vertical one.
            return Document.AddElement(new Opening { Host = host, BoundaryCurves = profile, Level = host == null ? null : host.Level });
        }

        /// <summary>A rectangular opening in a wall, given by two corners.</summary>
        public Opening NewOpening(Wall wall, XYZ point1, XYZ point2)
        {
            return Document.AddElement(new Opening { Host = wall, IsRectBoundary = true, BoundaryRect = new List<XYZ> { point1, point2 }, Level = wall.Level });
        }

        /// <summary>A shaft opening between two levels.</summary>
        public Opening NewOpening(Level bottomLevel, Level topLevel, CurveArray profile)
        {
            return Document.AddElement(new Opening { BoundaryCurves = profile, Level = bottomLevel, TopLevel = topLevel });
        }

        public View3D NewView3D(XYZ viewDirection)
        {
            return Document.AddElement(new View3D { ViewDirection = viewDirection, Name = "3D View " + (Document.AllElements.OfType<View3D>().Count() + 1) });
        }

        /// <summary>A bar set on a host: its curves, type, hooks and their orientations.</summary>
        public Rebar NewRebar(RebarStyle style, RebarBarType barType, RebarHookType startHook, RebarHookType endHook, Element host, XYZ normal,
            CurveArray curves, RebarHookOrientation startHookOrientation, RebarHookOrientation endHookOrientation, bool useExistingShapeIfPossible, bool createNewShape)
        {
            if (host == null || curves == null || curves.IsEmpty) throw new Autodesk.Revit.Exceptions.ArgumentException("A rebar needs a host and curves.");
            Rebar rebar = new Rebar
            {
                Style = style, BarType = barType, StartHook = startHook, EndHook = endHook, Host = host, Normal = normal,
                StartHookOrientation = startHookOrientation, EndHookOrientation = endHookOrientation,
                Category = Category(BuiltInCategory.OST_Rebar), Level = host.Level
            };
            foreach (Curve c in curves) rebar.Curves.Add(c);
            // No rebar shape is matched or made here and both shape flags go unused, whereas Revit
            // matches the curves to an existing shape or makes a new one as those flags allow.
            rebar.SetLayoutAsNumberWithSpacing(1, 0, true, true, true);
            return Document.AddElement(rebar);
        }

        public AreaReinforcement NewAreaReinforcement(Element host, CurveArray curves, XYZ majorDirection)
        {
            AreaReinforcement area = new AreaReinforcement { Host = host, MajorDirection = majorDirection, Level = host == null ? null : host.Level };
            foreach (Curve c in curves) area.Curves.Append(c);
            return Document.AddElement(area);
        }

        public PointLoad NewPointLoad(Reference reference, XYZ force, XYZ moment, bool isReaction, PointLoadType symbol, SketchPlane plane)
        {
            // isReaction and the sketch plane go unused in this stub, unlike Revit, which records
            // whether the load is a reaction.
            PointLoad load = new PointLoad { Force = force, Moment = moment, HostElement = reference == null ? null : reference.Element, ObjectType = symbol };
            XYZ point = reference == null ? null : reference.Point;
            load.Point = point;
            return Document.AddElement(load);
        }
    }

    /// <summary>Makes the elements of a family document.</summary>
    public class FamilyItemFactory : ItemFactoryBase
    {
        public FamilyItemFactory(Autodesk.Revit.DB.Document document) : base(document) { }

        public Extrusion NewExtrusion(bool isSolid, CurveArrArray profile, SketchPlane sketchPlane, double end)
        {
            return Document.AddElement(new Extrusion { IsSolid = isSolid, Sketch = profile, SketchPlane = sketchPlane, ExtrusionEnd = end });
        }

        public Blend NewBlend(bool isSolid, CurveArray topProfile, CurveArray baseProfile, SketchPlane sketchPlane)
        {
            return Document.AddElement(new Blend { IsSolid = isSolid, TopProfile = topProfile, BottomProfile = baseProfile, SketchPlane = sketchPlane });
        }

        public Sweep NewSweep(bool isSolid, CurveArray path, SketchPlane pathPlane, Profile profile, int profileLocationCurveIndex, ProfilePlaneLocation profilePlaneLocation)
        {
            return Document.AddElement(new Sweep
            {
                IsSolid = isSolid, Path = path, SketchPlane = pathPlane, Profile = profile,
                ProfileLocationCurveIndex = profileLocationCurveIndex, ProfilePlaneLocation = profilePlaneLocation
            });
        }

        public ReferencePoint NewReferencePoint(XYZ position) { return Document.AddElement(new ReferencePoint { Position = position }); }

        /// <summary>A curve through reference points: a line through the first and last.</summary>
        public CurveElement NewCurveByPoints(ReferencePointArray points)
        {
            if (points.Size < 2) throw new Autodesk.Revit.Exceptions.ArgumentException("A curve needs two points.");
            CurveElement curve = new CurveElement();
            // Reference points between the first and the last are dropped in this stub, whereas
            // Revit makes a curve through every point.
            curve.GeometryCurve = new Line(points.get_Item(0).Position, points.get_Item(points.Size - 1).Position, true);
            return Document.AddElement(curve);
        }

        public Form NewFormByCap(bool isSolid, ReferenceArray profile)
        {
            Form form = new Form { IsSolid = isSolid };
            form.References.Add(profile);
            return Document.AddElement(form);
        }

        public Form NewLoftForm(bool isSolid, ReferenceArrayArray profiles)
        {
            Form form = new Form { IsSolid = isSolid };
            foreach (ReferenceArray r in profiles) form.References.Add(r);
            return Document.AddElement(form);
        }
    }
}
