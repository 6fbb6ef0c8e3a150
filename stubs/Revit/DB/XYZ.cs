// Stand-in for the BIM host's API: Autodesk.Revit.DB.XYZ (a point or vector) and Transform.
using System;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// XYZ arithmetic always returns a new XYZ, and its coordinates are set only by a constructor.
    /// Transform maps a vector to the sum of its basis vectors scaled by the vector's coordinates,
    /// and maps a point by also adding Origin; Multiply applies the right transform first.
    /// </summary>
    public class XYZ
    {
        public XYZ() { }

        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }

        public static XYZ Zero { get { return new XYZ(0, 0, 0); } }
        public static XYZ BasisX { get { return new XYZ(1, 0, 0); } }
        public static XYZ BasisY { get { return new XYZ(0, 1, 0); } }
        public static XYZ BasisZ { get { return new XYZ(0, 0, 1); } }

        public double get_Item(int index) { return index == 0 ? X : index == 1 ? Y : Z; }

        [System.Runtime.CompilerServices.IndexerName("Coordinate")]
        public double this[int index] { get { return get_Item(index); } }

        /// <summary>
        /// The length is compared with zero exactly, so a vector of length 1e-12 is not zero here,
        /// whereas Revit's check allows a small tolerance.
        /// </summary>
        public bool IsZeroLength() { return GetLength() == 0; }

        public XYZ Add(XYZ p) { return new XYZ(X + p.X, Y + p.Y, Z + p.Z); }
        public XYZ Subtract(XYZ p) { return new XYZ(X - p.X, Y - p.Y, Z - p.Z); }
        public XYZ Multiply(double f) { return new XYZ(X * f, Y * f, Z * f); }
        public XYZ Divide(double f) { return new XYZ(X / f, Y / f, Z / f); }
        public XYZ Negate() { return new XYZ(-X, -Y, -Z); }
        public double DotProduct(XYZ p) { return X * p.X + Y * p.Y + Z * p.Z; }
        public XYZ CrossProduct(XYZ p) { return new XYZ(Y * p.Z - Z * p.Y, Z * p.X - X * p.Z, X * p.Y - Y * p.X); }
        public double GetLength() { return Math.Sqrt(X * X + Y * Y + Z * Z); }
        public double DistanceTo(XYZ p) { return Subtract(p).GetLength(); }

        public XYZ Normalize()
        {
            double length = GetLength();
            return length == 0 ? new XYZ(0, 0, 0) : Divide(length);
        }

        public bool IsAlmostEqualTo(XYZ p) { return IsAlmostEqualTo(p, 1e-9); }
        public bool IsAlmostEqualTo(XYZ p, double tolerance) { return DistanceTo(p) <= tolerance; }

        public static XYZ operator +(XYZ a, XYZ b) { return a.Add(b); }
        public static XYZ operator -(XYZ a, XYZ b) { return a.Subtract(b); }
        public static XYZ operator -(XYZ a) { return a.Negate(); }
        public static XYZ operator *(XYZ a, double f) { return a.Multiply(f); }
        public static XYZ operator *(double f, XYZ a) { return a.Multiply(f); }
        public static XYZ operator /(XYZ a, double f) { return a.Divide(f); }

        public override string ToString() { return "(" + X + ", " + Y + ", " + Z + ")"; }
    }

    /// <summary>A rotation and translation: the basis vectors and the origin.</summary>
    public class Transform
    {
        public Transform()
        {
            BasisX = XYZ.BasisX; BasisY = XYZ.BasisY; BasisZ = XYZ.BasisZ; Origin = XYZ.Zero;
        }

        public Transform(Transform source)
        {
            BasisX = source.BasisX; BasisY = source.BasisY; BasisZ = source.BasisZ; Origin = source.Origin;
        }

        public XYZ BasisX { get; set; }
        public XYZ BasisY { get; set; }
        public XYZ BasisZ { get; set; }
        public XYZ Origin { get; set; }

        public static Transform Identity { get { return new Transform(); } }

        public XYZ OfPoint(XYZ p) { return Origin + OfVector(p); }

        public XYZ OfVector(XYZ v) { return BasisX * v.X + BasisY * v.Y + BasisZ * v.Z; }

        public Transform Inverse
        {
            get
            {
                // the basis is orthonormal: the inverse rotation is the transposed one
                Transform t = new Transform();
                t.BasisX = new XYZ(BasisX.X, BasisY.X, BasisZ.X);
                t.BasisY = new XYZ(BasisX.Y, BasisY.Y, BasisZ.Y);
                t.BasisZ = new XYZ(BasisX.Z, BasisY.Z, BasisZ.Z);
                t.Origin = t.OfVector(Origin).Negate();
                return t;
            }
        }

        public Transform Multiply(Transform right)
        {
            Transform t = new Transform();
            t.BasisX = OfVector(right.BasisX);
            t.BasisY = OfVector(right.BasisY);
            t.BasisZ = OfVector(right.BasisZ);
            t.Origin = OfPoint(right.Origin);
            return t;
        }

        public static Transform operator *(Transform left, Transform right) { return left.Multiply(right); }

        public static Transform get_Translation(XYZ vector)
        {
            Transform t = new Transform();
            t.Origin = vector;
            return t;
        }

        /// <summary>The mirror in a plane.</summary>
        public static Transform get_Reflection(Plane plane)
        {
            XYZ n = plane.Normal;
            Transform t = new Transform();
            t.BasisX = XYZ.BasisX - n * (2 * n.X);
            t.BasisY = XYZ.BasisY - n * (2 * n.Y);
            t.BasisZ = XYZ.BasisZ - n * (2 * n.Z);
            t.Origin = n * (2 * n.DotProduct(plane.Origin));
            return t;
        }

        public static Transform get_Rotation(XYZ origin, XYZ axis, double angle)
        {
            XYZ a = axis.Normalize();
            double c = Math.Cos(angle), s = Math.Sin(angle), k = 1 - c;
            Transform t = new Transform();
            t.BasisX = new XYZ(c + a.X * a.X * k, a.Y * a.X * k + a.Z * s, a.Z * a.X * k - a.Y * s);
            t.BasisY = new XYZ(a.X * a.Y * k - a.Z * s, c + a.Y * a.Y * k, a.Z * a.Y * k + a.X * s);
            t.BasisZ = new XYZ(a.X * a.Z * k + a.Y * s, a.Y * a.Z * k - a.X * s, c + a.Z * a.Z * k);
            t.Origin = origin - t.OfVector(origin);
            return t;
        }
    }
}
