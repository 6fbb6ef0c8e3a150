// REX.ContentGenerator (the program's own content generator): a bar to place in the host: its polyline
// (or circle, or helix), bar type, hooks, plane and the bending shape recognised from its segments.
// Coordinates and lengths are in metres.
using System;
using System.Collections.Generic;
using REX.Common.Geometry;

namespace REX.ContentGenerator.Families
{
    /// <summary>
    /// The dimensions of a bending shape: the segment lengths A, B, C ... of the bar, in metres.
    /// </summary>
    [Serializable]
    public class REXRebarShapeDimensions : REXDescription, IComparable, System.Runtime.Serialization.ISerializable
    {
        public REXRebarShapeDimensions() { }

        public REXRebarShapeDimensions(REXRebarShapeDimensions source)
        {
            if (source == null) return;
            A = source.A; B = source.B; C = source.C; D = source.D; E = source.E; F = source.F;
            G = source.G; H = source.H; J = source.J; K = source.K; L = source.L; O = source.O; R = source.R; Z = source.Z;
        }

        /// <summary>Read back from a stream written through ISerializable: the named dimensions.</summary>
        protected REXRebarShapeDimensions(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            foreach (System.Runtime.Serialization.SerializationEntry e in info)
                if (e.Value is double) SetValue(e.Name, (double)e.Value);
        }

        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            foreach (System.Reflection.PropertyInfo p in this)
                info.AddValue(p.Name, (double)p.GetValue(this, null));
        }

        public double A { get; set; }
        public double B { get; set; }
        public double C { get; set; }
        public double D { get; set; }
        public double E { get; set; }
        public double F { get; set; }
        public double G { get; set; }
        public double H { get; set; }
        public double J { get; set; }
        public double K { get; set; }
        public double L { get; set; }
        public double O { get; set; }
        /// <summary>The bend radius.</summary>
        public double R { get; set; }
        public double Z { get; set; }

        /// <summary>The segment letters in order.</summary>
        internal static readonly string[] Letters = { "A", "B", "C", "D", "E", "F", "G", "H", "J", "K", "L", "O" };

        /// <summary>Sets the dimension of the given letter; false when there is none of that name.</summary>
        public bool SetValue(string name, double value)
        {
            System.Reflection.PropertyInfo p = GetType().GetProperty((name ?? string.Empty).Trim().ToUpperInvariant());
            if (p == null || p.PropertyType != typeof(double)) return false;
            p.SetValue(this, value, null);
            return true;
        }

        /// <summary>0 when every dimension agrees within 0.1 mm, else the sign of the first that differs.</summary>
        public int CompareTo(object obj)
        {
            REXRebarShapeDimensions other = obj as REXRebarShapeDimensions;
            if (other == null) return 1;
            foreach (System.Reflection.PropertyInfo p in this)
            {
                double a = (double)p.GetValue(this, null), b = (double)p.GetValue(other, null);
                if (Math.Abs(a - b) > 1e-4) return a < b ? -1 : 1;
            }
            return 0;
        }
    }

    /// <summary>A bending shape: its code and dimensions.</summary>
    [Serializable]
    public class REXRebarShapeDescription : REXDescription
    {
        /// <summary>The shape code, e.g. "00" for a straight bar.</summary>
        public string Code = string.Empty;

        public REXRebarShapeDimensions Dimensions = new REXRebarShapeDimensions();
    }

    [Serializable]
    public class REXFamilyType_RebarShape : REXFamilyType<REXRebarShapeDescription>
    {
        public REXFamilyType_RebarShape() : base(ECategoryType.RebarBarType) { }
    }

    /// <summary>The way the bar runs.</summary>
    public enum ERebarPath
    {
        Polyline = 0,
        Circle = 1,
        Spiral = 2,
    }

    /// <summary>
    /// A bar to place: the bar type, hooks, path and the local system of its plane.
    /// </summary>
    [Serializable]
    public class REXFamilyType_Rebar : REXFamilyType
    {
        public REXFamilyType_Rebar() : base(ECategoryType.RebarBarType) { ElementType = EElementType.Rebar; Material = EMaterial.Reinforcement; }

        public ERebarPath Path;

        /// <summary>The points of the bar's polyline.</summary>
        public List<REXxyz> Points = new List<REXxyz>();

        /// <summary>The normal of the bar's plane (of the helix axis for a spiral).</summary>
        public REXxyz Normal;

        /// <summary>True when the normal given was turned round to agree with the bar's own turning sense.</summary>
        public bool Inversed;

        /// <summary>True for a stirrup or tie.</summary>
        public bool Stirrup;

        public REXFamilyType_RebarBarType BarType;
        public REXFamilyType_RebarHook HookStart;
        public REXFamilyType_RebarHook HookEnd;

        /// <summary>The bending shape recognised from the segments.</summary>
        public REXFamilyType_RebarShape Shape = new REXFamilyType_RebarShape();

        /// <summary>The shape database it was matched in.</summary>
        public string ShapeDatabase = string.Empty;

        /// <summary>The unit direction of the first segment; null for a bar of no length.</summary>
        public REXxyz Vector;

        /// <summary>The first point of the bar (the centre of a circle or spiral) in the bar's local system (Trans3D_Loc).</summary>
        public REXxyz Origin;

        /// <summary>The bar's local system: origin at the first point, X along the first segment, Z the normal.</summary>
        public TransformDbl Trans3D_Loc = new TransformDbl();

        /// <summary>The system of the bar's plane with its origin at the global origin's projection.</summary>
        public TransformDbl Trans3D_2D = new TransformDbl();

        /// <summary>The contour of the bar in its local system, when one was built; null otherwise.</summary>
        public object ContourLoc;

        /// <summary>Circle and spiral: the diameter, the developed length (circle), the height and pitch (spiral).</summary>
        public double Diameter;
        public double Length;
        public double Height;
        public double Pitch;
    }
}
