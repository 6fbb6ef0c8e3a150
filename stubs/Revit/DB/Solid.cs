// Stand-in for the BIM host's API: the solid geometry of Autodesk.Revit.DB: GeometryElement,
// GeometryInstance, Solid, faces, edges and edge loops. A solid here is a prism: a closed polygon (the
// section) swept along a straight path, built by ElementGeometry from an element's location and section
// parameters.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>A list of geometry objects, in the order they were appended.</summary>
    public class GeometryObjectArray : IEnumerable
    {
        private readonly List<GeometryObject> m_items = new List<GeometryObject>();

        public int Size { get { return m_items.Count; } }
        public void Append(GeometryObject item) { m_items.Add(item); }
        public GeometryObject get_Item(int index) { return m_items[index]; }
        public GeometryObject Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class GeometryElement : GeometryObject
    {
        public GeometryElement() { Objects = new GeometryObjectArray(); }

        public GeometryObjectArray Objects { get; private set; }

        /// <summary>The material of the geometry's element, or null.</summary>
        public Element MaterialElement { get; set; }
    }

    /// <summary>The geometry of a type placed by a transform.</summary>
    public class GeometryInstance : GeometryObject
    {
        public GeometryInstance(GeometryElement symbolGeometry, Transform transform)
        {
            SymbolGeometry = symbolGeometry;
            Transform = transform;
        }

        public GeometryElement SymbolGeometry { get; private set; }
        public Transform Transform { get; private set; }
    }

    public class Edge : GeometryObject
    {
        private readonly Curve m_curve;

        public Edge(Curve curve) { m_curve = curve; }

        public IList<XYZ> Tessellate() { return m_curve.Tessellate(); }

        public XYZ Evaluate(double parameter) { return m_curve.Evaluate(parameter, true); }
    }

    public class EdgeArray : IEnumerable
    {
        private readonly List<Edge> m_items = new List<Edge>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(Edge edge) { m_items.Add(edge); }
        public Edge get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class EdgeArrayArray : IEnumerable
    {
        private readonly List<EdgeArray> m_items = new List<EdgeArray>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(EdgeArray loop) { m_items.Add(loop); }
        public EdgeArray get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public abstract class Face : GeometryObject
    {
        protected Face() { EdgeLoops = new EdgeArrayArray(); }

        /// <summary>The closed loops of edges that bound the face, the outer one first.</summary>
        public EdgeArrayArray EdgeLoops { get; private set; }

        public abstract double Area { get; }

        /// <summary>The face as a mesh.</summary>
        public abstract Mesh Triangulate();
    }

    /// <summary>A plane face bounded by one polygon.</summary>
    public class PlanarFace : Face
    {
        private readonly List<XYZ> m_polygon;

        public PlanarFace(IList<XYZ> polygon)
        {
            m_polygon = polygon.ToList();
            EdgeArray loop = new EdgeArray();
            for (int i = 0; i < m_polygon.Count; i++)
                loop.Append(new Edge(new Line(m_polygon[i], m_polygon[(i + 1) % m_polygon.Count], true)));
            EdgeLoops.Append(loop);

            XYZ n = XYZ.Zero;
            for (int i = 0; i < m_polygon.Count; i++)
                n = n + m_polygon[i].CrossProduct(m_polygon[(i + 1) % m_polygon.Count]);
            m_area = n.GetLength() / 2.0;
            Normal = n.Normalize();
            Origin = m_polygon[0];
        }

        private readonly double m_area;

        public XYZ Normal { get; private set; }
        public XYZ Origin { get; private set; }
        public override double Area { get { return m_area; } }

        /// <summary>The face as a mesh: its corners, each once, in the order of its outline.</summary>
        public override Mesh Triangulate()
        {
            Mesh mesh = new Mesh();
            foreach (XYZ p in m_polygon) mesh.Vertices.Add(p);
            return mesh;
        }
    }

    /// <summary>A face on a cylinder, about its axis (the stand-in's prisms have none).</summary>
    public abstract class CylindricalFace : Face
    {
        public XYZ Axis { get; protected set; }
    }

    public class FaceArray : IEnumerable
    {
        private readonly List<Face> m_items = new List<Face>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(Face face) { m_items.Add(face); }
        public Face get_Item(int index) { return m_items[index]; }

        [System.Runtime.CompilerServices.IndexerName("Items")]
        public Face this[int index] { get { return m_items[index]; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>A closed solid given by its faces.</summary>
    public class Solid : GeometryObject
    {
        public Solid()
        {
            Faces = new FaceArray();
            Edges = new EdgeArray();
        }

        public FaceArray Faces { get; private set; }
        public EdgeArray Edges { get; private set; }
        public double Volume { get; internal set; }

        /// <summary>
        /// The prism of a section polygon (counter-clockwise seen from the tip of the path) swept along
        /// the straight path from start to end: two end faces and one side face per polygon side.
        /// </summary>
        internal static Solid Prism(IList<XYZ> section, XYZ path)
        {
            Solid solid = new Solid();
            int n = section.Count;
            List<XYZ> top = section.Select(p => p + path).ToList();
            solid.Faces.Append(new PlanarFace(section.Reverse().ToList()));
            solid.Faces.Append(new PlanarFace(top));
            for (int i = 0; i < n; i++)
            {
                int j = (i + 1) % n;
                solid.Faces.Append(new PlanarFace(new List<XYZ> { section[i], section[j], top[j], top[i] }));
            }
            for (int i = 0; i < n; i++)
            {
                int j = (i + 1) % n;
                solid.Edges.Append(new Edge(new Line(section[i], section[j], true)));
                solid.Edges.Append(new Edge(new Line(top[i], top[j], true)));
                solid.Edges.Append(new Edge(new Line(section[i], top[i], true)));
            }
            PlanarFace bottom = (PlanarFace)solid.Faces.get_Item(0);
            solid.Volume = Math.Abs(bottom.Area * bottom.Normal.DotProduct(path));
            return solid;
        }
    }
}
