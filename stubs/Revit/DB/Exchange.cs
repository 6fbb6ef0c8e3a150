// Stand-in for the BIM host's API: the members of Autodesk.Revit.DB that the model exchange with the analysis
// program (016) calls: beam systems, ceilings and floors, plan views, curtain grids and their mullions, the
// box of an element in a view, and the collector of the elements that a view shows.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>A set of beams laid out in a sketched area (kept as an element of its own).</summary>
    public class BeamSystem : Element
    {
    }

    /// <summary>A host that is a ceiling or a floor.</summary>
    public class CeilingAndFloor : HostObject
    {
    }

    /// <summary>A plan view of a level.</summary>
    public class ViewPlan : View
    {
    }

    /// <summary>The grid of a curtain wall: its mullions.</summary>
    public class CurtainGrid
    {
        private readonly ElementSet m_mullions = new ElementSet();

        public ElementSet Mullions { get { return m_mullions; } }
    }

    public partial class Wall
    {
        /// <summary>The grid of a curtain wall, or null for a basic wall.</summary>
        public CurtainGrid CurtainGrid { get; set; }
    }

    public partial class BoundingBoxXYZ
    {
        private readonly bool[] m_minEnabled = { true, true, true };
        private readonly bool[] m_maxEnabled = { true, true, true };

        /// <summary>Whether the box is bounded at its low end along a dimension (0 X, 1 Y, 2 Z).</summary>
        public bool MinEnabled(int dimension) { return m_minEnabled[dimension]; }

        /// <summary>Whether the box is bounded at its high end along a dimension (0 X, 1 Y, 2 Z).</summary>
        public bool MaxEnabled(int dimension) { return m_maxEnabled[dimension]; }
    }

    public partial class Element
    {
        /// <summary>
        /// The box around the element's geometry (a grid's curve, else its solids and lines, else its location),
        /// in model coordinates; null where the element has none, or where the view hides its category.
        /// </summary>
        public BoundingBoxXYZ BoundingBox(View view)
        {
            if (view != null && Category != null && !view.getVisibility(Category)) return null;
            List<XYZ> points = new List<XYZ>();
            Grid grid = this as Grid;
            if (grid != null && grid.Curve != null) points.AddRange(grid.Curve.Tessellate());
            else Collect(ElementGeometry.GeometryOf(this), Transform.Identity, points);
            if (points.Count == 0)
            {
                LocationPoint lp = Location as LocationPoint;
                LocationCurve lc = Location as LocationCurve;
                if (lp != null) points.Add(lp.Point);
                else if (lc != null) points.AddRange(lc.Curve.Tessellate());
            }
            if (points.Count == 0) return null;
            return new BoundingBoxXYZ
            {
                Min = new XYZ(points.Min(p => p.X), points.Min(p => p.Y), points.Min(p => p.Z)),
                Max = new XYZ(points.Max(p => p.X), points.Max(p => p.Y), points.Max(p => p.Z))
            };
        }

        private static void Collect(GeometryElement geometry, Transform placement, List<XYZ> points)
        {
            foreach (GeometryObject o in geometry.Objects)
            {
                Curve curve = o as Curve;
                Solid solid = o as Solid;
                GeometryInstance instance = o as GeometryInstance;
                if (curve != null) points.AddRange(curve.Tessellate().Select(placement.OfPoint));
                else if (solid != null)
                    foreach (Edge e in solid.Edges) points.AddRange(e.Tessellate().Select(placement.OfPoint));
                else if (instance != null) Collect(instance.SymbolGeometry, placement.Multiply(instance.Transform), points);
            }
        }
    }

    public partial class FilteredElementCollector
    {
        /// <summary>A collector of the elements that the view shows: those of the categories it does not hide.</summary>
        public FilteredElementCollector(Document document, ElementId viewId) : this(document)
        {
            View view = document.GetElement(viewId) as View;
            if (view != null) m_filters.Add(e => e.Category == null || view.getVisibility(e.Category));
        }
    }
}
