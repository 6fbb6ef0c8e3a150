// Stand-in for the BIM host's API: the geometry of Autodesk.Revit.DB (curves, faces, edges, solids,
// the geometry of an element) as plain in-memory objects.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Models the host's curves, planes, references and meshes as in-memory values. Lines, arcs and
    /// ellipses compute their end points, lengths and evaluated points from the numbers they were
    /// built with. Distance and Ellipse.Length work from the points Tessellate gives, so they
    /// approximate what the host computes exactly. Line, Arc and Ellipse have public constructors
    /// here, where the host builds them through factory methods.
    /// </summary>
    public abstract class GeometryObject
    {
    }

    public abstract class Curve : GeometryObject
    {
        public abstract XYZ get_EndPoint(int index);

        public XYZ EndPoint(int index) { return get_EndPoint(index); }

        public abstract double Length { get; }

        public abstract XYZ Evaluate(double parameter, bool normalized);

        internal abstract Curve CreateTransformed(Transform transform);

        internal bool IsBound { get; set; }

        public XYZ GetEndPoint(int index) { return get_EndPoint(index); }

        public Curve get_Transformed(Transform transform) { return CreateTransformed(transform); }

        /// <summary>The reference to an end of the curve.</summary>
        public Reference get_EndPointReference(int index) { return new Reference(this, index); }

        public Reference EndPointReference(int index) { return get_EndPointReference(index); }

        /// <summary>
        /// The host returns null here for a curve that was not taken from element geometry with
        /// references computed. This stub always returns a new reference with Index -1.
        /// </summary>
        public Reference Reference { get { return new Reference(this, -1); } }

        /// <summary>The shortest distance from a point to the curve.</summary>
        public double Distance(XYZ point)
        {
            // The host measures to the true curve. This stub takes the nearest point on each chord
            // between consecutive points of Tessellate, so for an arc or ellipse the result can
            // differ from the host's by up to the sag of a chord.
            double best = double.MaxValue;
            IList<XYZ> points = Tessellate();
            for (int i = 0; i + 1 < points.Count; i++)
            {
                XYZ a = points[i], d = points[i + 1] - a;
                double l2 = d.DotProduct(d);
                double t = l2 == 0 ? 0 : Math.Max(0, Math.Min(1, (point - a).DotProduct(d) / l2));
                best = Math.Min(best, point.DistanceTo(a + d * t));
            }
            return best;
        }

        /// <summary>Points along the curve: the two ends of a line, or points every 5 degrees of an arc.</summary>
        public virtual IList<XYZ> Tessellate()
        {
            return new List<XYZ> { get_EndPoint(0), get_EndPoint(1) };
        }
    }

    public class Line : Curve
    {
        private readonly XYZ m_start;
        private readonly XYZ m_end;

        public Line(XYZ start, XYZ end, bool bound)
        {
            m_start = start;
            m_end = end;
            IsBound = bound;
        }

        public override XYZ get_EndPoint(int index) { return index == 0 ? m_start : m_end; }

        public override double Length { get { return m_start.DistanceTo(m_end); } }

        public XYZ Direction { get { return (m_end - m_start).Normalize(); } }

        public XYZ Origin { get { return m_start; } }

        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? parameter : parameter / Math.Max(Length, 1e-12);
            return m_start + (m_end - m_start) * t;
        }

        internal override Curve CreateTransformed(Transform transform)
        {
            return new Line(transform.OfPoint(m_start), transform.OfPoint(m_end), IsBound);
        }
    }

    /// <summary>A circular arc: center, radius, the X and Y directions of its plane and its angle range.</summary>
    public class Arc : Curve
    {
        public Arc(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis)
        {
            Center = center;
            Radius = radius;
            StartAngle = startAngle;
            EndAngle = endAngle;
            XDirection = xAxis.Normalize();
            YDirection = yAxis.Normalize();
            IsBound = true;
        }

        /// <summary>The arc through three points: start, end and a point on it.</summary>
        internal static Arc ByThreePoints(XYZ start, XYZ end, XYZ onArc)
        {
            XYZ a = start - onArc, b = end - onArc;
            XYZ n = a.CrossProduct(b);
            double n2 = n.DotProduct(n);
            if (n2 < 1e-18) throw new Autodesk.Revit.Exceptions.ArgumentException("The points are on one line.");
            XYZ center = onArc + (b * a.DotProduct(a) - a * b.DotProduct(b)).CrossProduct(n) / (2 * n2);
            double radius = center.DistanceTo(start);
            XYZ x = (start - center).Normalize();
            XYZ normal = n.Normalize().Negate();
            XYZ y = normal.CrossProduct(x).Normalize();
            double end1 = Math.Atan2((end - center).DotProduct(y), (end - center).DotProduct(x));
            double mid = Math.Atan2((onArc - center).DotProduct(y), (onArc - center).DotProduct(x));
            if (end1 < 0) end1 += 2 * Math.PI;
            if (mid < 0) mid += 2 * Math.PI;
            if (mid > end1)
            {
                // the point on the arc lies the other way round: turn the plane over
                y = y.Negate();
                end1 = 2 * Math.PI - end1;
            }
            return new Arc(center, radius, 0, end1, x, y);
        }

        public XYZ Center { get; private set; }
        public double Radius { get; private set; }
        public double StartAngle { get; private set; }
        public double EndAngle { get; private set; }
        private XYZ XDirection { get; set; }
        private XYZ YDirection { get; set; }
        public XYZ Normal { get { return XDirection.CrossProduct(YDirection); } }

        private XYZ At(double angle) { return Center + XDirection * (Radius * Math.Cos(angle)) + YDirection * (Radius * Math.Sin(angle)); }

        public override XYZ get_EndPoint(int index) { return At(index == 0 ? StartAngle : EndAngle); }

        public override double Length { get { return Radius * Math.Abs(EndAngle - StartAngle); } }

        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double angle = normalized ? StartAngle + (EndAngle - StartAngle) * parameter : parameter;
            return At(angle);
        }

        public override IList<XYZ> Tessellate()
        {
            // A fixed step of 5 degrees, with at least two segments, stands in for the host's
            // tolerance-based tessellation. For example, a half-turn arc gives 36 segments and 37
            // points.
            int n = Math.Max(2, (int)Math.Ceiling(Math.Abs(EndAngle - StartAngle) / (Math.PI / 36)));
            List<XYZ> points = new List<XYZ>();
            for (int i = 0; i <= n; i++) points.Add(At(StartAngle + (EndAngle - StartAngle) * i / n));
            return points;
        }

        internal override Curve CreateTransformed(Transform transform)
        {
            return new Arc(transform.OfPoint(Center), Radius, StartAngle, EndAngle, transform.OfVector(XDirection), transform.OfVector(YDirection));
        }
    }

    public class CurveArray : IEnumerable
    {
        private readonly List<Curve> m_items = new List<Curve>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(Curve curve) { m_items.Add(curve); }
        public void Clear() { m_items.Clear(); }
        public Curve get_Item(int index) { return m_items[index]; }
        public Curve Item(int index) { return m_items[index]; }
        [System.Runtime.CompilerServices.IndexerName("Items")]
        public Curve this[int index] { get { return m_items[index]; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
        public CurveArrayIterator ForwardIterator() { return new CurveArrayIterator(m_items); }
    }

    public class CurveArrayIterator : ElementSetIterator
    {
        internal CurveArrayIterator(IList items) : base(items) { }
    }

    /// <summary>An ellipse or elliptical arc: center, radii along its X and Y directions, angle range.</summary>
    public class Ellipse : Curve
    {
        public Ellipse(XYZ center, double radiusX, double radiusY, XYZ xAxis, XYZ yAxis, double startParameter, double endParameter)
        {
            Center = center;
            RadiusX = radiusX;
            RadiusY = radiusY;
            XDirection = xAxis.Normalize();
            YDirection = yAxis.Normalize();
            StartParameter = startParameter;
            EndParameter = endParameter;
            IsBound = true;
        }

        private XYZ Center { get; set; }
        private double RadiusX { get; set; }
        private double RadiusY { get; set; }
        private XYZ XDirection { get; set; }
        private XYZ YDirection { get; set; }
        private double StartParameter { get; set; }
        private double EndParameter { get; set; }

        private XYZ At(double angle) { return Center + XDirection * (RadiusX * Math.Cos(angle)) + YDirection * (RadiusY * Math.Sin(angle)); }

        public override XYZ get_EndPoint(int index) { return At(index == 0 ? StartParameter : EndParameter); }

        public override double Length
        {
            get
            {
                IList<XYZ> p = Tessellate();
                double l = 0;
                // The sum of chord lengths is never more than the true length the host returns, so
                // this comes out slightly short for any curved span.
                for (int i = 0; i + 1 < p.Count; i++) l += p[i].DistanceTo(p[i + 1]);
                return l;
            }
        }

        public override IList<XYZ> Tessellate()
        {
            int n = Math.Max(2, (int)Math.Ceiling(Math.Abs(EndParameter - StartParameter) / (Math.PI / 36)));
            List<XYZ> points = new List<XYZ>();
            for (int i = 0; i <= n; i++) points.Add(At(StartParameter + (EndParameter - StartParameter) * i / n));
            return points;
        }

        public override XYZ Evaluate(double parameter, bool normalized)
        {
            return At(normalized ? StartParameter + (EndParameter - StartParameter) * parameter : parameter);
        }

        internal override Curve CreateTransformed(Transform transform)
        {
            return new Ellipse(transform.OfPoint(Center), RadiusX, RadiusY, transform.OfVector(XDirection), transform.OfVector(YDirection), StartParameter, EndParameter);
        }
    }

    public class CurveArrArray : IEnumerable
    {
        private readonly List<CurveArray> m_items = new List<CurveArray>();

        public int Size { get { return m_items.Count; } }
        public void Append(CurveArray curves) { m_items.Add(curves); }
        public CurveArray get_Item(int index) { return m_items[index]; }

        [System.Runtime.CompilerServices.IndexerName("Items")]
        public CurveArray this[int index] { get { return m_items[index]; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public enum DetailLevels { Undefined, Medium, Fine }

    public class Options
    {
        public bool ComputeReferences { get; set; }
        public View View { get; set; }
        public DetailLevels DetailLevel { get; set; }
    }

    /// <summary>A plane: its origin, normal and the X and Y directions in it.</summary>
    public class Plane
    {
        public Plane(XYZ normal, XYZ origin)
        {
            Normal = normal.Normalize();
            Origin = origin;
            XYZ helper = Math.Abs(Normal.Z) < 0.9 ? XYZ.BasisZ : XYZ.BasisX;
            XVec = helper.CrossProduct(Normal).Normalize();
            YVec = Normal.CrossProduct(XVec);
        }

        public Plane(XYZ xVec, XYZ yVec, XYZ origin)
        {
            XVec = xVec.Normalize();
            YVec = yVec.Normalize();
            Origin = origin;
            Normal = XVec.CrossProduct(YVec).Normalize();
        }

        public XYZ Normal { get; private set; }
        public XYZ Origin { get; private set; }
        public XYZ XVec { get; private set; }
        public XYZ YVec { get; private set; }
    }

    /// <summary>A reference to a geometry object (a curve or one of its ends, a face) or to an element.</summary>
    public class Reference
    {
        /// <summary>
        /// The host offers no public constructor that takes an arbitrary target and index; of these
        /// two, it only has the one taking an element.
        /// </summary>
        public Reference(object target, int index)
        {
            Target = target;
            Index = index;
        }

        public Reference(Element element) : this(element, -1) { ElementId = element.Id; Element = element; }

        internal object Target { get; private set; }
        internal int Index { get; private set; }

        /// <summary>The point referred to: the end of a curve, or null.</summary>
        internal XYZ Point
        {
            get
            {
                Curve c = Target as Curve;
                return c != null && Index >= 0 ? c.get_EndPoint(Index) : null;
            }
        }
        public ElementId ElementId { get; private set; }
        public Element Element { get; private set; }
    }

    public class ReferenceArray : IEnumerable
    {
        private readonly List<Reference> m_items = new List<Reference>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(Reference reference) { m_items.Add(reference); }
        public Reference get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class ReferenceArrayArray : IEnumerable
    {
        private readonly List<ReferenceArray> m_items = new List<ReferenceArray>();

        public int Size { get { return m_items.Count; } }
        public void Append(ReferenceArray references) { m_items.Add(references); }
        public ReferenceArray get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>A profile: its curves.</summary>
    public class Profile
    {
        public Profile(CurveArray curves) { Curves = curves; }
        public CurveArray Curves { get; private set; }
    }

    /// <summary>A profile made of loops of curves; Curves holds the curves of all loops.</summary>
    public class CurveLoopsProfile : Profile
    {
        public CurveLoopsProfile(CurveArrArray loops) : base(new CurveArray())
        {
            foreach (CurveArray loop in loops)
                foreach (Curve c in loop) Curves.Append(c);
        }

    }

    /// <summary>A mesh: its vertices (the stand-in's faces are plane polygons, whose mesh is their corners).</summary>
    public class Mesh : GeometryObject
    {
        /// <summary>
        /// The host's mesh also carries triangles; this stub keeps vertices only.
        /// </summary>
        public Mesh() { Vertices = new List<XYZ>(); }

        public IList<XYZ> Vertices { get; private set; }
    }

    public class Color
    {
        public Color(byte red, byte green, byte blue)
        {
            Red = red;
            Green = green;
            Blue = blue;
        }

        public byte Red { get; set; }
        public byte Green { get; set; }
        public byte Blue { get; set; }
    }
}
