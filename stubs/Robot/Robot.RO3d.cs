// Stand-in for the analysis program's 3D reinforcement data (RO3dDataLib: elements, bars, distributions,
// solids, dimension symbols), its geometry library (ROGeLib) and its bar libraries (ROBarNormDbLib: bar
// standards; ROBarShapeDbLib: bar shapes and their attribute data). All kept in memory as built.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace RO3dDataLib
{
    /// <summary>A list that makes its items on Append; indexes start at 1.</summary>
    [Serializable]
    public class RO3dList<T>
    {
        private readonly List<T> items = new List<T>();
        private readonly Func<int, T> make;

        public RO3dList(Func<int, T> make) { this.make = make; }

        public int Count { get { return items.Count; } }
        public T Get(int index) { return items[index - 1]; }

        public T Append()
        {
            var item = make(items.Count + 1);
            items.Add(item);
            return item;
        }

        /// <summary>Appends the item made for the given number (an index the item refers to).</summary>
        public T Append(int number)
        {
            var item = make(number);
            items.Add(item);
            return item;
        }

        internal void AddExisting(T item) { items.Add(item); }
        internal IEnumerable<T> All { get { return items; } }
    }

    public partial class ROIdClass
    {
        private static int last;
        private string text;

        public ROIdClass() { text = (++last).ToString(CultureInfo.InvariantCulture); }

        public string String { get { return text; } }
        public void CopyFrom(IROId other) { text = other.String; }
    }

    /// <summary>The 3D data of one drawing: elements and the solid bodies they refer to.</summary>
    public partial class RO3dMngrClass
    {
        private readonly RO3dList<IRO3dElement> elements = new RO3dList<IRO3dElement>(i => new RO3dElementClass());
        private readonly RO3dList<RO3dBody> bodies = new RO3dList<RO3dBody>(i => new RO3dBodyClass());

        public RO3dList<IRO3dElement> Elements { get { return elements; } }
        public RO3dList<RO3dBody> Bodies { get { return bodies; } }

        public void AppendFrom(RO3dMngr other)
        {
            foreach (var e in other.Elements.All) elements.AddExisting(e);
            foreach (var b in other.Bodies.All) bodies.AddExisting(b);
        }
    }

    public partial class RO3dElementClass
    {
        private readonly ROIdClass id = new ROIdClass();
        private readonly RO3dReinforcementClass reinforcement = new RO3dReinforcementClass();
        private readonly RO3dSolidClass solid = new RO3dSolidClass();
        private readonly RO3dSymbolsClass symbols = new RO3dSymbolsClass();
        private readonly SortedDictionary<int, string> levelNames = new SortedDictionary<int, string>();
        private readonly SortedDictionary<int, double> levelOffsets = new SortedDictionary<int, double>();
        private readonly SortedDictionary<int, double> levelValues = new SortedDictionary<int, double>();

        public RO3dReinforcement Reinforcement { get { return reinforcement; } }
        public RO3dSolid Solid { get { return solid; } }
        public RO3dSymbols Symbols { get { return symbols; } }
        public IROId ReturnId() { return id; }
        public void set_LevelName(int index, string name) { levelNames[index] = name; }
        public void set_LevelOffset(int index, double offset) { levelOffsets[index] = offset; }
        public void set_LevelValue(int index, double value) { levelValues[index] = value; }
    }

    public partial class RO3dReinforcementClass
    {
        private readonly RO3dList<IRO3dReItem> items = new RO3dList<IRO3dReItem>(i => new RO3dReItemClass());
        private readonly RO3dShapesClass shapes = new RO3dShapesClass();
        private readonly RO3dDistributionsClass distributions = new RO3dDistributionsClass();

        public RO3dList<IRO3dReItem> Items { get { return items; } }
        public RO3dShapes Shapes { get { return shapes; } }
        public RO3dDistributions Distributions { get { return distributions; } }
    }

    public partial class RO3dShapesClass
    {
        private readonly RO3dList<IRO3dReBar> bars = new RO3dList<IRO3dReBar>(i => new RO3dReBarClass(i));

        public IRO3dReBar AppendBar() { return bars.Append(); }
    }

    /// <summary>Zone and free distributions share one numbering, as the items refer to them by index.</summary>
    public partial class RO3dDistributionsClass
    {
        private readonly List<object> all = new List<object>();

        public IRO3dReZoneDistribution AppendZoneDistr()
        {
            var d = new RO3dReZoneDistributionClass(all.Count + 1);
            all.Add(d);
            return d;
        }

        public IRO3dReFreeDistribution AppendFreeDistr()
        {
            var d = new RO3dReFreeDistributionClass(all.Count + 1);
            all.Add(d);
            return d;
        }
    }

    public partial class RO3dSolidClass
    {
        private readonly RO3dList<IRO3dSolidSection> sections = new RO3dList<IRO3dSolidSection>(i => new RO3dSolidSectionClass());
        private readonly RO3dList<IROId> mainBodies = new RO3dList<IROId>(i => new ROIdClass());
        private readonly RO3dList<IROId> adjoiningBodies = new RO3dList<IROId>(i => new ROIdClass());

        public RO3dList<IRO3dSolidSection> Sections { get { return sections; } }
        public RO3dList<IROId> MainBodies { get { return mainBodies; } }
        public RO3dList<IROId> AdjoiningBodies { get { return adjoiningBodies; } }
    }

    public partial class RO3dSymbolsClass
    {
        private readonly RO3dList<IRO3dCote> cotes = new RO3dList<IRO3dCote>(i => new RO3dCoteClass());
        private readonly RO3dList<IRO3dAxis> axises = new RO3dList<IRO3dAxis>(i => new RO3dAxisClass());

        public RO3dList<IRO3dCote> Cotes { get { return cotes; } }
        public RO3dList<IRO3dAxis> Axises { get { return axises; } }
    }

    public partial class RO3dReItemClass
    {
        private readonly RO3dList<IROId> solidBodies = new RO3dList<IROId>(i => new ROIdClass());

        public RO3dList<IROId> SolidBodiesIdxes { get { return solidBodies; } }
    }

    public partial class RO3dReBarClass
    {
        private readonly int index;
        private RO3dReShapeParametersClass parameters;
        private RO3dReShapeSegmentsClass segments;

        internal RO3dReBarClass(int index) { this.index = index; }

        public int GetIndex() { return index; }

        /// <summary>Describes the shape by its code and parameters (replacing segments given before).</summary>
        public IRO3dReShapeParameters AssignParameters()
        {
            segments = null;
            return parameters = new RO3dReShapeParametersClass();
        }

        /// <summary>Describes the shape by its segments (replacing parameters given before).</summary>
        public IRO3dReShapeSegments AssignSegments()
        {
            parameters = null;
            return segments = new RO3dReShapeSegmentsClass();
        }
    }

    public partial class RO3dReShapeParametersClass
    {
        private readonly RO3dList<IRO3dReShapeParameter> list = new RO3dList<IRO3dReShapeParameter>(i => new RO3dReShapeParameterClass());

        public IRO3dReShapeParameter Append() { return list.Append(); }
    }

    public partial class RO3dReShapeSegmentsClass
    {
        private readonly List<object> segments = new List<object>();

        private T Add<T>(T segment)
        {
            segments.Add(segment);
            return segment;
        }

        public IRO3dReShapeLineSegment AppendLineSegment() { return Add(new RO3dReShapeLineSegmentClass()); }
        public IRO3dReShapeArcSegment AppendArcSegment() { return Add(new RO3dReShapeArcSegmentClass()); }
        public IRO3dReShapeCircle AppendCircle() { return Add(new RO3dReShapeCircleClass()); }
    }

    public partial class RO3dReZoneDistributionClass
    {
        private readonly int index;
        private readonly RO3dList<IRO3dReDistrZone> zones = new RO3dList<IRO3dReDistrZone>(i => new RO3dReDistrZoneClass());
        private ROGeLib.ROGeSingleLineSegment3dClass line;

        internal RO3dReZoneDistributionClass(int index) { this.index = index; }

        public int GetIndex() { return index; }
        public IRO3dReDistrZone Append() { return zones.Append(); }
        public ROGeLib.ROGeSingleLineSegment3d AssignLineDistributionLine() { return line = new ROGeLib.ROGeSingleLineSegment3dClass(); }
    }

    public partial class RO3dReFreeDistributionClass
    {
        private readonly int index;
        private readonly List<ROGeLib.ROGeMatrix3dClass> placements = new List<ROGeLib.ROGeMatrix3dClass>();

        internal RO3dReFreeDistributionClass(int index) { this.index = index; }

        public int GetIndex() { return index; }

        /// <summary>Adds the placement of one more bar of the group.</summary>
        public ROGeLib.ROGeMatrix3d Append()
        {
            var m = new ROGeLib.ROGeMatrix3dClass();
            placements.Add(m);
            return m;
        }
    }

    public partial class RO3dSolidSectionClass
    {
        private readonly RO3dList<IRO3dSolidSectionItem> items = new RO3dList<IRO3dSolidSectionItem>(i => new RO3dSolidSectionItemClass());

        public IRO3dSolidSectionItem Append() { return items.Append(); }
    }

    public partial class RO3dCoteClass
    {
        private readonly RO3dList<IRO3dCoteItem> items = new RO3dList<IRO3dCoteItem>(i => new RO3dCoteItemClass());

        public IRO3dCoteItem Append() { return items.Append(); }
    }

    public partial class RO3dAxisClass
    {
        private readonly List<string> names = new List<string>();
        private ROGeLib.ROGeSingleLineSegment3dClass line;

        public void AppendName(string name) { names.Add(name); }
        public ROGeLib.ROGeSingleLineSegment3d AssignLineSegment() { return line = new ROGeLib.ROGeSingleLineSegment3dClass(); }
    }

    /// <summary>A solid body: boxes, sweeps and pyramids made from points and boundaries, and bodies added to it.</summary>
    public partial class RO3dBodyClass
    {
        private readonly ROIdClass id = new ROIdClass();
        private readonly List<string> parts = new List<string>();

        public IROId ReturnId() { return id; }
        public void Add(RO3dBody other) { parts.Add("body " + other.ReturnId().String); }
        /// <summary>
        /// CreateBox and the three Create methods after it only add a word naming the kind of solid
        /// to parts. They ignore the points, vectors, radius and boundaries passed in, so no
        /// geometry exists in this stub, whereas the library's body builds the solid from them.
        /// </summary>
        public void CreateBox(ROGeLib.ROGePoint3d p1, ROGeLib.ROGePoint3d p2) { parts.Add("box"); }
        public void CreateCircleSweep(ROGeLib.ROGePoint3d center, ROGeLib.ROGeVector3d normal, double radius, ROGeLib.ROGeBoundary3d path) { parts.Add("circle sweep"); }
        public void CreatePyramid(ROGeLib.ROGeBoundary3d bottom, ROGeLib.ROGeBoundary3d top) { parts.Add("pyramid"); }
        public void CreateSweep(ROGeLib.ROGeBoundary3d section, ROGeLib.ROGeBoundary3d path) { parts.Add("sweep"); }
    }
}

namespace ROGeLib
{
    public partial class ROGePoint3dClass
    {
        public void SetXYZ(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }
    }

    public partial class ROGeVector3dClass
    {
        public void SetXYZ(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public void SetByPoints(ROGePoint3d from, ROGePoint3d to) { SetXYZ(to.X - from.X, to.Y - from.Y, to.Z - from.Z); }
    }

    /// <summary>A 4x4 transformation, row-major, acting on column vectors.</summary>
    public partial class ROGeMatrix3dClass
    {
        private double[,] m = Identity();

        internal double this[int r, int c] { get { return m[r, c]; } }

        private static double[,] Identity()
        {
            var i = new double[4, 4];
            for (int k = 0; k < 4; k++) i[k, k] = 1.0;
            return i;
        }

        public void CopyFrom(ROGeMatrix3d other) { m = (double[,])((ROGeMatrix3dClass)other).m.Clone(); }

        /// <summary>this = other * this.</summary>
        public void PreMultBy(ROGeMatrix3d other)
        {
            var o = ((ROGeMatrix3dClass)other).m;
            var r = new double[4, 4];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    for (int k = 0; k < 4; k++)
                        r[i, j] += o[i, k] * m[k, j];
            m = r;
        }

        /// <summary>Rotation by angle (radians) about the axis through the center.</summary>
        public void SetToRotation(double angle, ROGeVector3d axis, ROGePoint3d center)
        {
            double len = Math.Sqrt(axis.X * axis.X + axis.Y * axis.Y + axis.Z * axis.Z);
            if (len == 0) throw new ArgumentException("The rotation axis has no length.");
            double x = axis.X / len, y = axis.Y / len, z = axis.Z / len;
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            m = Identity();
            m[0, 0] = t * x * x + c; m[0, 1] = t * x * y - s * z; m[0, 2] = t * x * z + s * y;
            m[1, 0] = t * x * y + s * z; m[1, 1] = t * y * y + c; m[1, 2] = t * y * z - s * x;
            m[2, 0] = t * x * z - s * y; m[2, 1] = t * y * z + s * x; m[2, 2] = t * z * z + c;
            for (int i = 0; i < 3; i++)
                m[i, 3] = (i == 0 ? center.X : i == 1 ? center.Y : center.Z)
                    - (m[i, 0] * center.X + m[i, 1] * center.Y + m[i, 2] * center.Z);
        }

        public void SetToTranslation(ROGeVector3d vector)
        {
            m = Identity();
            m[0, 3] = vector.X;
            m[1, 3] = vector.Y;
            m[2, 3] = vector.Z;
        }

        /// <summary>The transformation from the local system (origin and axes) to the global one.</summary>
        public void SetCoordSystem(ROGePoint3d origin, ROGeVector3d xAxis, ROGeVector3d yAxis, ROGeVector3d zAxis)
        {
            m = Identity();
            ROGeVector3d[] axes = { xAxis, yAxis, zAxis };
            for (int c = 0; c < 3; c++)
            {
                m[0, c] = axes[c].X;
                m[1, c] = axes[c].Y;
                m[2, c] = axes[c].Z;
            }
            m[0, 3] = origin.X;
            m[1, 3] = origin.Y;
            m[2, 3] = origin.Z;
        }
    }

    /// <summary>A closed outline of line segments.</summary>
    public partial class ROGeBoundary3dClass
    {
        private readonly List<ROGeSingleLineSegment3dClass> segments = new List<ROGeSingleLineSegment3dClass>();

        public int Count { get { return segments.Count; } }

        public ROGeSingleLineSegment3d AppendLineSegment()
        {
            var s = new ROGeSingleLineSegment3dClass();
            segments.Add(s);
            return s;
        }
    }
}

namespace ROBarNormDbLib
{
    /// <summary>
    /// A bar standard: steels, each with its diameters (value, name, plain or ribbed, bend and hook data), and
    /// the hook angles. Load reads a standard file of the stand-in's own text format:
    ///   hooks;angle1;angle2...        (angles in degrees)
    ///   lengthmode;n
    ///   metric;0|1
    ///   steel;NAME
    ///   diam;value;name;plain(0|1);bend;hookBend;hookLength1;hookLength2...
    /// (diam lines belong to the steel above them). Indexes start at 0.
    /// </summary>
    public partial class BarNormDbAccessClass
    {
        [Serializable]
        private class NormDiameter
        {
            public double Value, Bend, HookBend;
            public string Name;
            public int Plain;
            public List<double> HookLengths = new List<double>();
        }

        [Serializable]
        private class NormSteel
        {
            public string Name;
            public List<NormDiameter> Diameters = new List<NormDiameter>();
        }

        private readonly List<NormSteel> steels = new List<NormSteel>();
        private readonly List<double> hookAngles = new List<double>();
        private int metric = 1;
        private int lengthMode;
        private int seismic, stirrup;

        /// <summary>Reads the standard file; 1 when it was read, -1 when it is missing or unreadable.</summary>
        public int Load(string path)
        {
            if (string.IsNullOrEmpty(path) || !System.IO.File.Exists(path)) return -1;
            steels.Clear();
            hookAngles.Clear();
            var inv = CultureInfo.InvariantCulture;
            try
            {
                foreach (var raw in System.IO.File.ReadAllLines(path))
                {
                    var f = raw.Split(';');
                    switch (f[0].Trim().ToLowerInvariant())
                    {
                        case "hooks": for (int i = 1; i < f.Length; i++) hookAngles.Add(double.Parse(f[i], inv)); break;
                        case "lengthmode": lengthMode = int.Parse(f[1], inv); break;
                        case "metric": metric = int.Parse(f[1], inv); break;
                        case "steel": steels.Add(new NormSteel { Name = f[1] }); break;
                        case "diam":
                            var d = new NormDiameter { Value = double.Parse(f[1], inv), Name = f[2], Plain = int.Parse(f[3], inv), Bend = double.Parse(f[4], inv), HookBend = double.Parse(f[5], inv) };
                            for (int i = 6; i < f.Length; i++) d.HookLengths.Add(double.Parse(f[i], inv));
                            steels[steels.Count - 1].Diameters.Add(d);
                            break;
                    }
                }
            }
            catch (Exception e) when (e is FormatException || e is ArgumentOutOfRangeException || e is IndexOutOfRangeException)
            {
                return -1;
            }
            return 1;
        }

        private NormDiameter D(int steel, int diam) { return steels[steel].Diameters[diam]; }

        public int IsMetric() { return metric; }
        public int SteelSize() { return steels.Count; }
        public string GetSteel(int index) { return steels[index].Name; }
        public int Steel_DiamSize(int steel) { return steels[steel].Diameters.Count; }
        public double GetSteelDiam(int steel, int diam) { return D(steel, diam).Value; }
        public string GetSteelDiam_Name(int steel, int diam) { return D(steel, diam).Name; }
        public int GetSteelDiam_IsPlain(int steel, int diam) { return D(steel, diam).Plain; }
        public double GetSteelDiam_BendDiam(int steel, int diam) { return D(steel, diam).Bend; }
        public double GetSteelDiam_HookBendDiam(int steel, int diam) { return D(steel, diam).HookBend; }
        public double GetSteelDiam_HookLength(int steel, int diam, int hook) { return D(steel, diam).HookLengths[hook]; }
        public int HookAngleSize() { return hookAngles.Count; }
        public double GetHookAngle(int index) { return hookAngles[index]; }
        public int GetHookLenMode() { return lengthMode; }
        public void SetIsSeismic(int value) { seismic = value; }
        public void SetIsStirrup(int value) { stirrup = value; }
    }
}

namespace ROBarShapeDbLib
{
    /// <summary>The editor of one bar shape: its attribute data.</summary>
    public partial class ROBarEditorClass
    {
        private readonly RbctDataClass data = new RbctDataClass();

        public IRbctData GetData() { return bar ?? data; }
        public int RefreshObject() { BuildRealGeometry(); return 1; }
        public void Close() { }
    }

    /// <summary>Attribute data: named attributes, each a set of named values by index.</summary>
    public partial class RbctDataClass
    {
        private readonly Dictionary<string, List<RbctAttributeClass>> attributes = new Dictionary<string, List<RbctAttributeClass>>();

        private List<RbctAttributeClass> Of(string name)
        {
            List<RbctAttributeClass> list;
            if (!attributes.TryGetValue(name, out list)) attributes[name] = list = new List<RbctAttributeClass>();
            return list;
        }

        /// <summary>The attribute of the name at the index (0-based; -1 for the first), made when missing.</summary>
        public IRbctAttribute GetAttribute(string name, int index)
        {
            var list = Of(name);
            if (index < 0) index = 0;
            while (list.Count <= index) list.Add(new RbctAttributeClass());
            return list[index];
        }

        public short GetAttributeNumber(string name) { return (short)Of(name).Count; }

        public int SetAttributeNumber(string name, int count)
        {
            var list = Of(name);
            while (list.Count < count) list.Add(new RbctAttributeClass());
            if (list.Count > count) list.RemoveRange(count, list.Count - count);
            return 1;
        }
    }

    public partial class RbctAttributeClass
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>();

        private static string Key(string name, int index) { return name + "#" + index.ToString(CultureInfo.InvariantCulture); }

        private T Get<T>(string name, int index)
        {
            object v;
            return values.TryGetValue(Key(name, index), out v) && v is T ? (T)v : default(T);
        }

        public IRbctData GetDataPointerValue(string name, int index)
        {
            var d = Get<RbctDataClass>(name, index);
            if (d == null) values[Key(name, index)] = d = new RbctDataClass();
            return d;
        }

        public double GetDoubleValue(string name, int index) { return Get<double>(name, index); }
        public int GetLongValue(string name, int index) { return Get<int>(name, index); }
        public string GetStringValue(string name, int index) { return Get<string>(name, index) ?? ""; }
        public object GetPoint3dValue(string name, int index) { return Get<double[]>(name, index) ?? new double[3]; }
        public int SetDoubleValue(string name, double value, int index) { values[Key(name, index)] = value; return 1; }
        public int SetLongValue(string name, int value, int index) { values[Key(name, index)] = value; return 1; }
        public int SetPoint3dValue(string name, double[] value, int index) { values[Key(name, index)] = (double[])value.Clone(); return 1; }
        public int SetMatrix3dValue(string name, double[,] value, int index) { values[Key(name, index)] = (double[,])value.Clone(); return 1; }
    }
}

namespace Autodesk.RO.BarNorm
{
    // The files name these namespaces of the bar libraries' managed wrappers but use none of their types;
    // this internal marker only makes each namespace exist.
    internal static class NamespaceMarker { }
}

namespace Autodesk.RO.BarNormDb { internal static class NamespaceMarker { } }

namespace Autodesk.RO.BarNormDb.Interop { internal static class NamespaceMarker { } }

namespace Autodesk.RO.BarShape { internal static class NamespaceMarker { } }

namespace Autodesk.RO.BarShapeDb { internal static class NamespaceMarker { } }

namespace Autodesk.RO.Base { internal static class NamespaceMarker { } }

namespace Autodesk.RO.Ge.Interop { internal static class NamespaceMarker { } }
