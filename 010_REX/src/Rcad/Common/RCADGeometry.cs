using System;
using System.Collections;
using System.Collections.Generic;

namespace Rcad.Common
{
    /// <summary>
    /// A point of the drawing, in the drawing's work units. Points compare equal when every
    /// coordinate differs by less than <see cref="Precision"/>; a null point equals only null.
    /// </summary>
    public class RCADPoint
    {
        public const double Precision = 1e-6;

        public double X;
        public double Y;
        public double Z;

        public RCADPoint()
        {
        }

        public RCADPoint(double x, double y)
            : this(x, y, 0.0)
        {
        }

        public RCADPoint(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public RCADPoint(RCADPoint source)
        {
            if (source == null) return;
            X = source.X;
            Y = source.Y;
            Z = source.Z;
        }

        /// <summary>Reads X, Y and Z from the first three items; missing items stay 0.</summary>
        public RCADPoint(double[] xyz)
        {
            if (xyz == null) return;
            if (xyz.Length > 0) X = xyz[0];
            if (xyz.Length > 1) Y = xyz[1];
            if (xyz.Length > 2) Z = xyz[2];
        }

        public RCADPoint(object xyz)
            : this(xyz as double[])
        {
        }

        public void Set(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        /// <summary>Moves the point by the given offsets.</summary>
        public void AddVal(double dx, double dy, double dz)
        {
            X += dx;
            Y += dy;
            Z += dz;
        }

        public double[] ToArray()
        {
            return new double[] { X, Y, Z };
        }

        public double Distance(RCADPoint other)
        {
            double dx = other.X - X, dy = other.Y - Y, dz = other.Z - Z;
            return Math.Sqrt(dx * dx + dy * dy + dz * dz);
        }

        /// <summary>The point of the smallest coordinates of both.</summary>
        public static RCADPoint Min(RCADPoint a, RCADPoint b)
        {
            return new RCADPoint(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z));
        }

        /// <summary>The point of the largest coordinates of both.</summary>
        public static RCADPoint Max(RCADPoint a, RCADPoint b)
        {
            return new RCADPoint(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z));
        }

        public static RCADPoint operator +(RCADPoint a, RCADPoint b)
        {
            return new RCADPoint(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        }

        public static RCADPoint operator -(RCADPoint a, RCADPoint b)
        {
            return new RCADPoint(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        }

        public static RCADPoint operator +(RCADPoint a, RCADVector v)
        {
            return new RCADPoint(a.X + v.X, a.Y + v.Y, a.Z + v.Z);
        }

        public static RCADPoint operator -(RCADPoint a, RCADVector v)
        {
            return new RCADPoint(a.X - v.X, a.Y - v.Y, a.Z - v.Z);
        }

        public static RCADPoint operator *(RCADPoint a, double k)
        {
            return new RCADPoint(a.X * k, a.Y * k, a.Z * k);
        }

        public static RCADPoint operator *(double k, RCADPoint a)
        {
            return a * k;
        }

        public static RCADPoint operator /(RCADPoint a, double k)
        {
            return new RCADPoint(a.X / k, a.Y / k, a.Z / k);
        }

        public static RCADPoint operator -(RCADPoint a)
        {
            return new RCADPoint(-a.X, -a.Y, -a.Z);
        }

        public static bool operator ==(RCADPoint a, RCADPoint b)
        {
            if (ReferenceEquals(a, b)) return true;
            if (ReferenceEquals(a, null) || ReferenceEquals(b, null)) return false;
            return Math.Abs(a.X - b.X) < Precision && Math.Abs(a.Y - b.Y) < Precision && Math.Abs(a.Z - b.Z) < Precision;
        }

        public static bool operator !=(RCADPoint a, RCADPoint b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            return this == (obj as RCADPoint);
        }

        public override int GetHashCode()
        {
            return 0;
        }

        public override string ToString()
        {
            return X + ";" + Y + ";" + Z;
        }
    }

    /// <summary>
    /// A vector with the point it starts from (the origin by default), so that it can also serve
    /// as a segment from <see cref="Start"/> to <see cref="End"/>.
    /// </summary>
    public class RCADVector
    {
        public double X;
        public double Y;
        public double Z;
        private RCADPoint start = new RCADPoint();

        public RCADVector()
        {
        }

        public RCADVector(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        /// <summary>The vector from the origin to the point.</summary>
        public RCADVector(RCADPoint end)
            : this(end.X, end.Y, end.Z)
        {
        }

        /// <summary>The vector from <paramref name="from"/> to <paramref name="to"/>, starting at <paramref name="from"/>.</summary>
        public RCADVector(RCADPoint from, RCADPoint to)
            : this(to.X - from.X, to.Y - from.Y, to.Z - from.Z)
        {
            start = new RCADPoint(from);
        }

        public RCADVector(double[] xyz)
            : this(new RCADPoint(xyz))
        {
        }

        public RCADVector(RCADVector source)
            : this(source.X, source.Y, source.Z)
        {
            start = new RCADPoint(source.start);
        }

        public RCADPoint Start
        {
            get { return start; }
            set { start = new RCADPoint(value); }
        }

        public RCADPoint End
        {
            get { return start + this; }
        }

        public double Length
        {
            get { return Math.Sqrt(X * X + Y * Y + Z * Z); }
        }

        /// <summary>The vector of length 1 in the same direction (a zero vector stays zero).</summary>
        public RCADVector Unitary
        {
            get
            {
                double len = Length;
                RCADVector v = len == 0.0 ? new RCADVector(this) : new RCADVector(X / len, Y / len, Z / len);
                v.start = new RCADPoint(start);
                return v;
            }
        }

        /// <summary>The vector turned by 90 degrees counter-clockwise in the XY plane.</summary>
        public RCADVector Normal
        {
            get
            {
                RCADVector v = new RCADVector(-Y, X, Z);
                v.start = new RCADPoint(start);
                return v;
            }
        }

        public double[] ToArray()
        {
            return new double[] { X, Y, Z };
        }

        /// <summary>The end point of the vector taken from the origin.</summary>
        public RCADPoint ToPoint()
        {
            return new RCADPoint(X, Y, Z);
        }

        public RCADLine ToLine()
        {
            return new RCADLine(start, End);
        }

        public double ProductScalar(RCADVector v)
        {
            return X * v.X + Y * v.Y + Z * v.Z;
        }

        public static RCADVector ProductVector(RCADVector a, RCADVector b)
        {
            return new RCADVector(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X);
        }

        /// <summary>The angle between the vectors in radians (0 to pi); 0 when either is zero.</summary>
        public static double Angle(RCADVector a, RCADVector b)
        {
            double len = a.Length * b.Length;
            if (len == 0.0) return 0.0;
            double cos = a.ProductScalar(b) / len;
            return Math.Acos(Math.Max(-1.0, Math.Min(1.0, cos)));
        }

        public double Angle(RCADVector v)
        {
            return Angle(this, v);
        }

        /// <summary>Turns the vector by the angle (radians) about the Z axis.</summary>
        public void Rotate(double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            double x = X * c - Y * s;
            double y = X * s + Y * c;
            X = x;
            Y = y;
        }

        /// <summary>The foot of the perpendicular from the point onto the line of this vector.</summary>
        public RCADPoint Project(RCADPoint p)
        {
            double len2 = X * X + Y * Y + Z * Z;
            if (len2 == 0.0) return new RCADPoint(start);
            double t = ((p.X - start.X) * X + (p.Y - start.Y) * Y + (p.Z - start.Z) * Z) / len2;
            return new RCADPoint(start.X + t * X, start.Y + t * Y, start.Z + t * Z);
        }

        /// <summary>
        /// Projects the point along the view direction onto the line of this vector. Gives null
        /// when the view direction is parallel to the vector, so no point of the line is hit.
        /// </summary>
        public RCADPoint Project(RCADPoint p, RCADVector view)
        {
            // Solve start + t * this = p + s * view in the plane normal to this x view.
            RCADVector n = ProductVector(this, view);
            double n2 = n.ProductScalar(n);
            if (n2 < RCADPoint.Precision * RCADPoint.Precision) return null;
            RCADVector w = new RCADVector(start, p);
            double t = ProductVector(w, view).ProductScalar(n) / n2;
            return new RCADPoint(start.X + t * X, start.Y + t * Y, start.Z + t * Z);
        }

        public static RCADVector operator +(RCADVector a, RCADVector b)
        {
            RCADVector v = new RCADVector(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
            v.start = new RCADPoint(a.start);
            return v;
        }

        public static RCADVector operator -(RCADVector a, RCADVector b)
        {
            RCADVector v = new RCADVector(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
            v.start = new RCADPoint(a.start);
            return v;
        }

        public static RCADVector operator -(RCADVector a)
        {
            RCADVector v = new RCADVector(-a.X, -a.Y, -a.Z);
            v.start = new RCADPoint(a.start);
            return v;
        }

        public static RCADVector operator *(RCADVector a, double k)
        {
            RCADVector v = new RCADVector(a.X * k, a.Y * k, a.Z * k);
            v.start = new RCADPoint(a.start);
            return v;
        }

        public static RCADVector operator *(double k, RCADVector a)
        {
            return a * k;
        }

        public static RCADVector operator /(RCADVector a, double k)
        {
            return a * (1.0 / k);
        }
    }

    /// <summary>An infinite line through two points, as <see cref="RCADGeom"/> intersects it.</summary>
    public class RCADLine
    {
        public RCADPoint Start;
        public RCADPoint End;

        public RCADLine(RCADPoint start, RCADPoint end)
        {
            Start = new RCADPoint(start);
            End = new RCADPoint(end);
        }

        public RCADVector Direction
        {
            get { return new RCADVector(Start, End); }
        }

        /// <summary>Moves the line parallel to itself so that it passes through the point.</summary>
        public void MoveTo(RCADPoint p)
        {
            RCADVector d = Direction;
            Start = new RCADPoint(p);
            End = p + d;
        }
    }

    /// <summary>The box of the smallest and the largest coordinates of some points.</summary>
    public class RCADBoundary
    {
        public RCADPoint Min;
        public RCADPoint Max;

        public RCADBoundary()
        {
            Min = new RCADPoint();
            Max = new RCADPoint();
        }

        public RCADBoundary(RCADPoint a, RCADPoint b)
        {
            Min = RCADPoint.Min(a, b);
            Max = RCADPoint.Max(a, b);
        }

        public double LenX { get { return Max.X - Min.X; } }
        public double LenY { get { return Max.Y - Min.Y; } }
        public double LenZ { get { return Max.Z - Min.Z; } }

        public RCADPoint Center
        {
            get { return (Min + Max) / 2.0; }
        }
    }

    /// <summary>
    /// An ordered list of points (an outline or a bar path). Min, Max and the lengths are those of
    /// the box around the points.
    /// </summary>
    public class RCADPointArray : IEnumerable
    {
        private readonly List<RCADPoint> points = new List<RCADPoint>();

        public RCADPointArray()
        {
        }

        /// <summary>Copies the points, so later changes to the source do not reach this array.</summary>
        public RCADPointArray(RCADPointArray source)
        {
            if (source == null) return;
            foreach (RCADPoint p in source.points) points.Add(new RCADPoint(p));
        }

        /// <summary>Reads X, Y, Z triples from a flat array.</summary>
        public RCADPointArray(double[] xyz)
        {
            if (xyz == null) return;
            for (int i = 0; i + 2 < xyz.Length; i += 3)
                points.Add(new RCADPoint(xyz[i], xyz[i + 1], xyz[i + 2]));
        }

        public RCADPointArray(object xyz)
            : this(xyz as double[])
        {
        }

        public RCADPointArray(IEnumerable<RCADPoint> source)
        {
            foreach (RCADPoint p in source) points.Add(new RCADPoint(p));
        }

        /// <summary>A copy of the points moved by the offset.</summary>
        public static RCADPointArray operator +(RCADPointArray a, RCADPoint offset)
        {
            RCADPointArray moved = new RCADPointArray();
            foreach (RCADPoint p in a.points) moved.points.Add(p + offset);
            return moved;
        }

        public int Count
        {
            get { return points.Count; }
        }

        public RCADPoint this[int index]
        {
            get { return points[index]; }
            set { points[index] = value; }
        }

        public void Add(RCADPoint p)
        {
            points.Add(p);
        }

        /// <summary>Moves every point by the offset.</summary>
        public void AddVal(RCADPoint p)
        {
            AddVal(p.X, p.Y, p.Z);
        }

        /// <summary>Moves every point by the offsets.</summary>
        public void AddVal(double dx, double dy, double dz)
        {
            foreach (RCADPoint p in points) p.AddVal(dx, dy, dz);
        }

        public void Insert(int index, RCADPoint p)
        {
            points.Insert(index, p);
        }

        public void RemoveAt(int index)
        {
            points.RemoveAt(index);
        }

        public void Clear()
        {
            points.Clear();
        }

        public void Reverse()
        {
            points.Reverse();
        }

        /// <summary>The points as a flat X, Y, Z array.</summary>
        public double[] ToArray()
        {
            double[] xyz = new double[points.Count * 3];
            for (int i = 0; i < points.Count; i++)
            {
                xyz[3 * i] = points[i].X;
                xyz[3 * i + 1] = points[i].Y;
                xyz[3 * i + 2] = points[i].Z;
            }
            return xyz;
        }

        public IEnumerator GetEnumerator()
        {
            return points.GetEnumerator();
        }

        /// <summary>The X of the first point; setting it sets X of every point.</summary>
        public double X
        {
            get { return points.Count == 0 ? 0.0 : points[0].X; }
            set { foreach (RCADPoint p in points) p.X = value; }
        }

        /// <summary>The Y of the first point; setting it sets Y of every point.</summary>
        public double Y
        {
            get { return points.Count == 0 ? 0.0 : points[0].Y; }
            set { foreach (RCADPoint p in points) p.Y = value; }
        }

        /// <summary>The Z of the first point; setting it sets Z of every point (to flatten the outline).</summary>
        public double Z
        {
            get { return points.Count == 0 ? 0.0 : points[0].Z; }
            set { foreach (RCADPoint p in points) p.Z = value; }
        }

        /// <summary>The smallest coordinates of the points (the origin when there are none).</summary>
        public RCADPoint Min
        {
            get
            {
                if (points.Count == 0) return new RCADPoint();
                RCADPoint m = new RCADPoint(points[0]);
                foreach (RCADPoint p in points) m = RCADPoint.Min(m, p);
                return m;
            }
        }

        /// <summary>The largest coordinates of the points (the origin when there are none).</summary>
        public RCADPoint Max
        {
            get
            {
                if (points.Count == 0) return new RCADPoint();
                RCADPoint m = new RCADPoint(points[0]);
                foreach (RCADPoint p in points) m = RCADPoint.Max(m, p);
                return m;
            }
        }

        public double LenX { get { return Max.X - Min.X; } }
        public double LenY { get { return Max.Y - Min.Y; } }
        public double LenZ { get { return Max.Z - Min.Z; } }

        /// <summary>
        /// The indices of the points that lie on the given side of the box around the points (top:
        /// largest Y, bottom: smallest Y, right: largest X, left: smallest X; a corner side needs
        /// both).
        /// </summary>
        public int[] SideIdx(ESide side)
        {
            RCADPoint min = Min, max = Max;
            List<int> found = new List<int>();
            for (int i = 0; i < points.Count; i++)
            {
                RCADPoint p = points[i];
                bool top = Math.Abs(p.Y - max.Y) < RCADPoint.Precision;
                bool bottom = Math.Abs(p.Y - min.Y) < RCADPoint.Precision;
                bool right = Math.Abs(p.X - max.X) < RCADPoint.Precision;
                bool left = Math.Abs(p.X - min.X) < RCADPoint.Precision;
                bool on;
                switch (side)
                {
                    case ESide.TOP: on = top; break;
                    case ESide.BOTTOM: on = bottom; break;
                    case ESide.RIGHT: on = right; break;
                    case ESide.LEFT: on = left; break;
                    case ESide.TOP_RIGHT: on = top && right; break;
                    case ESide.BOTTOM_RIGHT: on = bottom && right; break;
                    case ESide.BOTTOM_LEFT: on = bottom && left; break;
                    case ESide.TOP_LEFT: on = top && left; break;
                    default: on = false; break;
                }
                if (on) found.Add(i);
            }
            return found.ToArray();
        }
    }

    /// <summary>Plane constructions on drawing points.</summary>
    public static class RCADGeom
    {
        /// <summary>
        /// The crossing of the lines of the two vectors in the XY plane (Z of the first start), or
        /// null when they are parallel.
        /// </summary>
        public static RCADPoint Intersection(RCADVector a, RCADVector b)
        {
            double det = a.X * b.Y - a.Y * b.X;
            if (Math.Abs(det) < RCADPoint.Precision * RCADPoint.Precision) return null;
            double dx = b.Start.X - a.Start.X, dy = b.Start.Y - a.Start.Y;
            double t = (dx * b.Y - dy * b.X) / det;
            return new RCADPoint(a.Start.X + t * a.X, a.Start.Y + t * a.Y, a.Start.Z);
        }

        public static RCADPoint Intersection(RCADLine a, RCADLine b)
        {
            RCADVector va = a.Direction;
            RCADVector vb = b.Direction;
            return Intersection(va, vb);
        }

        /// <summary>
        /// The centre of the circle through the first, the middle and the last point (in XY), or
        /// the middle of the first and last point when they are in line.
        /// </summary>
        public static RCADPoint CircleCenter(RCADPointArray pts)
        {
            RCADPoint p1 = pts[0], p2 = pts[pts.Count / 2], p3 = pts[pts.Count - 1];
            double d = 2.0 * (p1.X * (p2.Y - p3.Y) + p2.X * (p3.Y - p1.Y) + p3.X * (p1.Y - p2.Y));
            if (Math.Abs(d) < RCADPoint.Precision) return (p1 + p3) / 2.0;
            double s1 = p1.X * p1.X + p1.Y * p1.Y, s2 = p2.X * p2.X + p2.Y * p2.Y, s3 = p3.X * p3.X + p3.Y * p3.Y;
            double x = (s1 * (p2.Y - p3.Y) + s2 * (p3.Y - p1.Y) + s3 * (p1.Y - p2.Y)) / d;
            double y = (s1 * (p3.X - p2.X) + s2 * (p1.X - p3.X) + s3 * (p2.X - p1.X)) / d;
            return new RCADPoint(x, y, p1.Z);
        }
    }
}
