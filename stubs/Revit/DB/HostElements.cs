// Stand-in for the BIM host's API: the model elements of Autodesk.Revit.DB that are not families:
// walls, floors and their types with their layers, continuous footings, levels, grids, views, openings,
// reference planes, groups, project location.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    public class HostObject : Element
    {
    }

    public enum CompoundStructureLayerFunction { Structure, Substrate, Insulation, Finish1, Finish2, Membrane, StructuralDeck, AirInsulation }

    public class CompoundStructureLayer
    {
        public CompoundStructureLayer(double thickness, Material material, CompoundStructureLayerFunction function)
        {
            Thickness = thickness;
            Material = material;
            Function = function;
        }

        public double Thickness { get; set; }
        public Material Material { get; set; }
        public CompoundStructureLayerFunction Function { get; set; }
    }

    public class CompoundStructureLayerArray : IEnumerable
    {
        private readonly List<CompoundStructureLayer> m_items = new List<CompoundStructureLayer>();

        public int Size { get { return m_items.Count; } }
        public void Append(CompoundStructureLayer layer) { m_items.Add(layer); }
        public CompoundStructureLayer get_Item(int index) { return m_items[index]; }

        [System.Runtime.CompilerServices.IndexerName("Items")]
        public CompoundStructureLayer this[int index] { get { return m_items[index]; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>The layers of a wall, floor or roof type.</summary>
    public class CompoundStructure
    {
        public CompoundStructure() { Layers = new CompoundStructureLayerArray(); }

        public CompoundStructureLayerArray Layers { get; private set; }
    }

    public class HostObjAttributes : ElementType
    {
        private CompoundStructure m_structure = new CompoundStructure();

        public CompoundStructure CompoundStructure
        {
            get { return m_structure; }
            set { m_structure = value; }
        }

        internal override void CopyStateFrom(ElementType source)
        {
            m_structure = new CompoundStructure();
            foreach (CompoundStructureLayer l in ((HostObjAttributes)source).m_structure.Layers)
                m_structure.Layers.Append(new CompoundStructureLayer(l.Thickness, l.Material, l.Function));
        }
    }

    public enum WallKind { Unknown, Basic, Curtain, Stacked }

    public class WallType : HostObjAttributes
    {
        public double Width { get; set; }
        public WallKind Kind { get; set; }
    }

    public enum StructuralWallUsage { NonBearing, Bearing }

    public partial class Wall : HostObject
    {
        public WallType WallType
        {
            get { return ObjectType as WallType; }
            set { ObjectType = value; }
        }

        public double Width { get { return WallType == null ? 0.0 : WallType.Width; } }

        public StructuralWallUsage StructuralUsage { get; set; }

        /// <summary>The horizontal normal of the wall line, to its exterior side.</summary>
        public XYZ Orientation
        {
            get
            {
                LocationCurve location = Location as LocationCurve;
                if (location == null) return XYZ.Zero;
                XYZ d = location.Curve.get_EndPoint(1) - location.Curve.get_EndPoint(0);
                return new XYZ(d.Y, -d.X, 0).Normalize();
            }
        }
    }

    public class FloorType : HostObjAttributes
    {
        public bool IsFoundationSlab { get; set; }
    }

    /// <summary>What a floor bears: nothing, a bearing slab, or a foundation (isolated, strip or slab).</summary>
    public enum SlabFoundationType { NonStructural, Structural, Isolated, Strip, Slab }

    public class Floor : HostObject
    {
        public FloorType FloorType
        {
            get { return ObjectType as FloorType; }
            set { ObjectType = value; }
        }

        /// <summary>The boundary the floor was made from.</summary>
        public CurveArray Profile { get; set; }

        public SlabFoundationType StructuralUsage { get; set; }

        /// <summary>The slope arrow and angle of a sloped floor, or null and 0.</summary>
        public Line SlopeArrow { get; set; }
        public double Slope { get; set; }
    }

    public class ContFootingType : HostObjAttributes
    {
    }

    /// <summary>A continuous footing under a wall.</summary>
    public class ContFooting : HostObject
    {
        public ContFootingType FootingType
        {
            get { return ObjectType as ContFootingType; }
            set { ObjectType = value; }
        }
    }

    public class Level : Element
    {
        public double Elevation { get; set; }

        /// <summary>The elevation above the project base point (the same as Elevation here).</summary>
        public double ProjectElevation { get { return Elevation; } }
    }

    public class GridType : ElementType
    {
    }

    public class Grid : Element
    {
        public Curve Curve { get; set; }
        public bool IsCurved { get { return !(Curve is Line); } }

        public GridType GridType
        {
            get { return ObjectType as GridType; }
            set { ObjectType = value; }
        }
    }

    public enum ViewType { Undefined, FloorPlan, EngineeringPlan, Elevation, ThreeD }

    /// <summary>A box and the transform that places it.</summary>
    public partial class BoundingBoxXYZ
    {
        public BoundingBoxXYZ()
        {
            Transform = Transform.Identity;
            Min = XYZ.Zero;
            Max = XYZ.Zero;
        }

        public Transform Transform { get; set; }
        public XYZ Min { get; set; }
        public XYZ Max { get; set; }
    }

    public class View : Element
    {
        private readonly List<Category> m_hidden = new List<Category>();

        public View()
        {
            CropBox = new BoundingBoxXYZ();
            ViewDirection = XYZ.BasisZ.Negate();
        }

        public string ViewName { get { return Name; } set { Name = value; } }
        public ViewType ViewType { get; set; }
        public BoundingBoxXYZ CropBox { get; set; }
        public XYZ ViewDirection { get; set; }

        /// <summary>The level of a plan view, or null.</summary>
        public Level GenLevel { get; set; }

        public void setVisibility(Category category, bool visible)
        {
            if (visible) m_hidden.Remove(category);
            else if (!m_hidden.Contains(category)) m_hidden.Add(category);
        }

        internal bool getVisibility(Category category) { return !m_hidden.Contains(category); }
    }

    public class View3D : View
    {
        public View3D() { ViewType = ViewType.ThreeD; }
    }

    public class Opening : Element
    {
        public Element Host { get; set; }

        /// <summary>The top level of a shaft opening, or null.</summary>
        public Level TopLevel { get; set; }

        public CurveArray BoundaryCurves { get; set; }

        /// <summary>Whether the opening is given by two corners (BoundaryRect) rather than by curves.</summary>
        public bool IsRectBoundary { get; set; }

        /// <summary>The two corners of a rectangular opening.</summary>
        public IList<XYZ> BoundaryRect { get; set; }
    }

    public class ReferencePlane : Element
    {
        internal XYZ BubbleEnd { get; set; }
        internal XYZ FreeEnd { get; set; }
        internal XYZ Normal { get; set; }
        public Reference Reference { get { return new Reference(this); } }
    }

    public class GroupType : ElementType
    {
    }

    public class Group : Element
    {
        private readonly ElementArray m_members = new ElementArray();

        public ElementArray Members { get { return m_members; } }

        public GroupType GroupType
        {
            get { return ObjectType as GroupType; }
            set { ObjectType = value; }
        }

        /// <summary>Dissolves the group: the group leaves the document, its members stay.</summary>
        public ElementSet Ungroup()
        {
            ElementSet members = new ElementSet();
            foreach (Element e in m_members) members.Insert(e);
            if (Document != null) Document.Delete(this);
            return members;
        }
    }

    /// <summary>A curtain-wall mullion: a family instance along a grid line of a curtain wall.</summary>
    public class Mullion : FamilyInstance
    {
        public FamilyInstance AsFamilyInstance { get; set; }
    }

    /// <summary>The position of the project: offsets east/west, north/south, elevation and the angle to true north.</summary>
    public class ProjectPosition
    {
        public ProjectPosition(double eastWest, double northSouth, double elevation, double angle)
        {
            EastWest = eastWest;
            NorthSouth = northSouth;
            Elevation = elevation;
            Angle = angle;
        }

        public double EastWest { get; set; }
        public double NorthSouth { get; set; }
        public double Elevation { get; set; }
        public double Angle { get; set; }
    }

    public class ProjectLocation : Element
    {
        private readonly Dictionary<string, ProjectPosition> m_positions = new Dictionary<string, ProjectPosition>();

        public ProjectPosition get_ProjectPosition(XYZ point)
        {
            ProjectPosition p;
            return m_positions.TryGetValue(point.ToString(), out p) ? p : new ProjectPosition(0, 0, 0, 0);
        }

        public void set_ProjectPosition(XYZ point, ProjectPosition position) { m_positions[point.ToString()] = position; }
    }
}
