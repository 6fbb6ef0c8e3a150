// Stand-in for the detailing host's geometry value types (Autodesk.SOLRADEX.Common: RbctDotPoint2d/3d,
// RbctDotVector3d, RbctDotMatrix3d, the 2D segments and contour parts, Geometry.Tolerance): plain math.
using System;

namespace Autodesk.SOLRADEX.Common
{
    public class RbctDotPoint2d
    {
        public double x;
        public double y;

        public RbctDotPoint2d() { }
        public RbctDotPoint2d(double x, double y) { this.x = x; this.y = y; }
        public RbctDotPoint2d(RbctDotPoint2d p) { x = p.x; y = p.y; }

        public static RbctDotPoint2d Zero { get { return new RbctDotPoint2d(); } }

        public RbctDotPoint3d ToRbctDotPoint3d { get { return new RbctDotPoint3d(x, y, 0.0); } }

        public RbctDotPoint2d GetMiddlePoint(RbctDotPoint2d other)
        {
            return new RbctDotPoint2d((x + other.x) / 2.0, (y + other.y) / 2.0);
        }
    }

    public class RbctDotPoint3d
    {
        public double x;
        public double y;
        public double z;

        public RbctDotPoint3d() { }
        public RbctDotPoint3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }
        public RbctDotPoint3d(RbctDotPoint3d p) { x = p.x; y = p.y; z = p.z; }

        public RbctDotPoint2d ToRbctDotPoint2d { get { return new RbctDotPoint2d(x, y); } }
        public RbctDotVector3d ToRbctDotVector3d { get { return new RbctDotVector3d(x, y, z); } }

        public RbctDotPoint3d GetMiddlePoint(RbctDotPoint3d other)
        {
            return new RbctDotPoint3d((x + other.x) / 2.0, (y + other.y) / 2.0, (z + other.z) / 2.0);
        }

        public RbctDotPoint3d TransformBy(RbctDotMatrix3d m)
        {
            return m.Apply(this);
        }

        public static RbctDotPoint3d operator +(RbctDotPoint3d p, RbctDotVector3d v)
        {
            return new RbctDotPoint3d(p.x + v.x, p.y + v.y, p.z + v.z);
        }
    }

    public class RbctDotVector3d
    {
        public double x;
        public double y;
        public double z;

        public RbctDotVector3d() { }
        public RbctDotVector3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }
        public RbctDotVector3d(RbctDotPoint3d from, RbctDotPoint3d to) { x = to.x - from.x; y = to.y - from.y; z = to.z - from.z; }

        public RbctDotVector3d GetNormal() { return Normalize(); }

        internal RbctDotVector3d Normalize()
        {
            double l = Math.Sqrt(x * x + y * y + z * z);
            return l == 0.0 ? new RbctDotVector3d(x, y, z) : new RbctDotVector3d(x / l, y / l, z / l);
        }

        public static RbctDotVector3d operator -(RbctDotVector3d v) { return new RbctDotVector3d(-v.x, -v.y, -v.z); }
    }

    /// <summary>Affine 3D transformation in the column-vector form: columns 0-2 are the images of the
    /// axes, column 3 the translation (p' = m * [x y z 1]), as the code's own matrices are written (a
    /// rotation [cos -sin; sin cos], a frame's origin read from column 3).</summary>
    public class RbctDotMatrix3d
    {
        public double[,] m = new double[4, 4];

        public RbctDotMatrix3d()
        {
            m[0, 0] = m[1, 1] = m[2, 2] = m[3, 3] = 1.0;
        }

        public double this[int row, int col]
        {
            get { return m[row, col]; }
            set { m[row, col] = value; }
        }

        public static RbctDotMatrix3d Displacement(RbctDotVector3d v)
        {
            RbctDotMatrix3d r = new RbctDotMatrix3d();
            r.m[0, 3] = v.x; r.m[1, 3] = v.y; r.m[2, 3] = v.z;
            return r;
        }

        /// <summary>Maps the world system onto the system with the given origin and axes.</summary>
        public static RbctDotMatrix3d AlignCoordinateSystem(RbctDotPoint3d origin, RbctDotVector3d xAxis, RbctDotVector3d yAxis, RbctDotVector3d zAxis)
        {
            RbctDotMatrix3d r = new RbctDotMatrix3d();
            RbctDotVector3d[] axes = { xAxis.Normalize(), yAxis.Normalize(), zAxis.Normalize() };
            for (int i = 0; i < 3; i++)
            {
                r.m[0, i] = axes[i].x; r.m[1, i] = axes[i].y; r.m[2, i] = axes[i].z;
            }
            r.m[0, 3] = origin.x; r.m[1, 3] = origin.y; r.m[2, 3] = origin.z;
            return r;
        }

        internal RbctDotPoint3d Apply(RbctDotPoint3d p)
        {
            return new RbctDotPoint3d(
                m[0, 0] * p.x + m[0, 1] * p.y + m[0, 2] * p.z + m[0, 3],
                m[1, 0] * p.x + m[1, 1] * p.y + m[1, 2] * p.z + m[1, 3],
                m[2, 0] * p.x + m[2, 1] * p.y + m[2, 2] * p.z + m[2, 3]);
        }

        internal RbctDotMatrix3d Inverse()
        {
            double a = m[0, 0], b = m[0, 1], c = m[0, 2], d = m[1, 0], e = m[1, 1], f = m[1, 2], g = m[2, 0], h = m[2, 1], k = m[2, 2];
            double det = a * (e * k - f * h) - b * (d * k - f * g) + c * (d * h - e * g);
            RbctDotMatrix3d r = new RbctDotMatrix3d();
            if (det == 0.0) return r;
            r.m[0, 0] = (e * k - f * h) / det; r.m[0, 1] = (c * h - b * k) / det; r.m[0, 2] = (b * f - c * e) / det;
            r.m[1, 0] = (f * g - d * k) / det; r.m[1, 1] = (a * k - c * g) / det; r.m[1, 2] = (c * d - a * f) / det;
            r.m[2, 0] = (d * h - e * g) / det; r.m[2, 1] = (b * g - a * h) / det; r.m[2, 2] = (a * e - b * d) / det;
            for (int i = 0; i < 3; i++)
                r.m[i, 3] = -(r.m[i, 0] * m[0, 3] + r.m[i, 1] * m[1, 3] + r.m[i, 2] * m[2, 3]);
            return r;
        }
    }

    /// <summary>A 2D segment of a path (line or circular arc through three points).</summary>
    public abstract class RbctDotSegment2d
    {
        public RbctDotPoint2d Start = new RbctDotPoint2d();
        public RbctDotPoint2d End = new RbctDotPoint2d();
    }

    public class RbctDotLineSeg2d : RbctDotSegment2d
    {
        public RbctDotLineSeg2d() { }
        public RbctDotLineSeg2d(RbctDotPoint2d start, RbctDotPoint2d end) { Start = start; End = end; }
    }

    public class RbctDotCircArc2d : RbctDotSegment2d
    {
        public RbctDotPoint2d Middle = new RbctDotPoint2d();

        public RbctDotCircArc2d() { }
        public RbctDotCircArc2d(RbctDotPoint2d start, RbctDotPoint2d middle, RbctDotPoint2d end) { Start = start; Middle = middle; End = end; }
    }

    /// <summary>A segment of a closed contour, given by its start point (the next segment's start ends it).</summary>
    public abstract class RbctDotPartSegment2d
    {
        public RbctDotPoint2d Start = new RbctDotPoint2d();
    }

    public class RbctDotPartLineSeg2d : RbctDotPartSegment2d
    {
    }

    public class RbctDotPartCircArc2d : RbctDotPartSegment2d
    {
        public RbctDotPoint2d Middle = new RbctDotPoint2d();
    }
}

namespace Autodesk.SOLRADEX.Common.Geometry
{
    public static class Tolerance
    {
        public static class Global
        {
            public static double EqualPoint = 1e-6;
        }
    }
}
