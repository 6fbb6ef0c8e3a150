// Stand-in for the analysis program's structure (RobotOM.RobotStructure): nodes, bars and objects kept
// by number in their servers, each with the labels given to it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace RobotOM
{
    public partial class RobotStructureClass
    {
        private readonly RobotNodeServerClass nodes;
        private readonly RobotBarServerClass bars;
        private readonly RobotObjObjectServerClass objects;
        private readonly RobotCaseServerClass cases = new RobotCaseServerClass();
        private readonly RobotLabelServerClass labels = new RobotLabelServerClass();
        private readonly RobotSelectionFactoryClass selections = new RobotSelectionFactoryClass();
        private readonly RobotResultServerClass results = new RobotResultServerClass();
        private readonly RobotStoreyMngrClass storeys = new RobotStoreyMngrClass();
        private readonly RobotFiniteElementServerClass finiteElements = new RobotFiniteElementServerClass();
        private readonly RobotGroupServerClass groups = new RobotGroupServerClass();
        private readonly RobotParamServerClass extParams = new RobotParamServerClass();
        private int lastUniqueId;

        public RobotStructureClass()
        {
            nodes = new RobotNodeServerClass(this);
            bars = new RobotBarServerClass(this);
            objects = new RobotObjObjectServerClass(this);
            selections.Owner = this;
        }

        internal int NextUniqueId() { return ++lastUniqueId; }
        internal RobotLabelServerClass LabelServer { get { return labels; } }

        public RobotNodeServer Nodes { get { return nodes; } }
        public RobotBarServer Bars { get { return bars; } }
        public RobotObjObjectServer Objects { get { return objects; } }
        public RobotCaseServer Cases { get { return cases; } }
        public RobotLabelServer Labels { get { return labels; } }
        public RobotSelectionFactory Selections { get { return selections; } }
        public RobotResultServer Results { get { return results; } }
        public RobotStoreyMngr Storeys { get { return storeys; } }
        public RobotFiniteElementServer FiniteElems { get { return finiteElements; } }
        public RobotGroupServer GroupObjects { get { return groups; } }
        public RobotParamServer ExtParams { get { return extParams; } }

        public RobotStructureCache CreateCache() { return new RobotStructureCacheClass(); }

        /// <summary>Adds the nodes and bars gathered in the cache, numbering the nodes after the existing ones.</summary>
        public void ApplyCache(RobotStructureCache cache)
        {
            var c = (RobotStructureCacheClass)cache;
            var nodeNumbers = new Dictionary<int, int>();
            foreach (var n in c.CachedNodes)
            {
                int number = nodes.FreeNumber;
                nodes.Create(number, n.Value[0], n.Value[1], n.Value[2]);
                nodeNumbers[n.Key] = number;
            }
            foreach (var b in c.CachedBars)
            {
                int number = bars.Exist(b.Number) == 0 ? b.Number : bars.FreeNumber;
                bars.Create(number, nodeNumbers[b.StartNode], nodeNumbers[b.EndNode]);
                var bar = (RobotBarClass)bars.Get(number);
                bar.Gamma = b.Gamma;
                if (!string.IsNullOrEmpty(b.Section)) bar.SetLabel(IRobotLabelType.I_LT_BAR_SECTION, b.Section);
                if (!string.IsNullOrEmpty(b.Material)) bar.SetLabel(IRobotLabelType.I_LT_MATERIAL, b.Material);
            }
        }

        public void Clear()
        {
            nodes.Clear();
            bars.Clear();
            objects.Clear();
        }

        /// <summary>
        /// Copies the nodes, bars, labels and simple load cases (with their records) of the other structure into
        /// this one. The names array holds "option=value" texts; with MergeFromSchemaId (025's update of an open
        /// model) a node at the place of an existing node updates that node, and a bar between the same two nodes
        /// updates that bar; otherwise each is added with a new number. With CorrectZAxis=TRUE a frame that stands
        /// along Y or X (its supported nodes all at its lowest level on that axis) is turned so that the axis becomes
        /// Z, its loads with it; with CorrectModel=TRUE nodes of the other structure at one place become one node
        /// and a bar left between one node and itself is dropped. A correction made is written to a log beside
        /// the loaded file (INFO_AXE_CORR:+Y+Z, INFO_MODEL_CORR:), named by the LogFile parameter of the
        /// schema 025 reads (its IFASchemaName) of both structures. The other options are not acted on.
        /// </summary>
        public void Merge(RobotStructureMergeData data, RobotNamesArray names)
        {
            var other = (RobotStructureClass)data.Structure;
            bool update = false, correctModel = false, correctZ = false;
            for (int i = 1; i <= names.Count; i++)
            {
                string option = names.Get(i) ?? "";
                if (option.StartsWith("MergeFromSchemaId=", StringComparison.Ordinal)) update = true;
                if (option == "CorrectModel=TRUE") correctModel = true;
                if (option == "CorrectZAxis=TRUE") correctZ = true;
            }
            int up = correctZ ? UpAxis(other) : 2;
            var log = new List<string>();
            if (up != 2) log.Add("INFO_AXE_CORR:" + (up == 1 ? "+Y" : "+X") + "+Z");

            var nodeNumbers = new Dictionary<int, int>();
            var added = new List<RobotNodeClass>();
            foreach (RobotNodeClass n in other.nodes.All)
            {
                double[] p = Turned(up, n.X, n.Y, n.Z);
                Func<RobotNodeClass, bool> here = e => Math.Abs(e.X - p[0]) < 1e-6 && Math.Abs(e.Y - p[1]) < 1e-6 && Math.Abs(e.Z - p[2]) < 1e-6;
                RobotNodeClass node = update ? nodes.All.FirstOrDefault(here) : null;
                if (node == null && correctModel && (node = added.FirstOrDefault(here)) != null && !log.Contains("INFO_MODEL_CORR:"))
                    log.Add("INFO_MODEL_CORR:");
                if (node == null)
                {
                    int number = nodes.FreeNumber;
                    nodes.Create(number, p[0], p[1], p[2]);
                    node = (RobotNodeClass)nodes.Get(number);
                    added.Add(node);
                }
                nodeNumbers[n.Number] = node.Number;
                n.CopyLabelsTo(node);
            }
            var barNumbers = new Dictionary<int, int>();
            foreach (RobotBarClass b in other.bars.All)
            {
                int start = nodeNumbers[b.StartNode], end = nodeNumbers[b.EndNode];
                if (correctModel && start == end) continue;
                RobotBarClass copy = update ? bars.All.FirstOrDefault(e => e.StartNode == start && e.EndNode == end) : null;
                if (copy == null)
                {
                    int number = bars.FreeNumber;
                    bars.Create(number, start, end);
                    copy = (RobotBarClass)bars.Get(number);
                }
                barNumbers[b.Number] = copy.Number;
                copy.Gamma = b.Gamma;
                b.CopyLabelsTo(copy);
            }
            foreach (var label in other.labels.AllLabels)
                if (!labels.IsAvailable(label.Type, label.Name)) labels.Store(label.Copy());

            for (int number = 1; number < other.cases.FreeNumber; number++)
            {
                var simple = other.cases.Get(number) as RobotSimpleCaseClass;
                if (simple == null) continue;
                var copy = cases.CreateSimple(cases.FreeNumber, simple.Name, IRobotCaseNature.I_CN_EXPLOATATION, IRobotCaseAnalizeType.I_CAT_STATIC_LINEAR);
                for (int i = 1; i <= simple.Records.Count; i++)
                {
                    var record = (RobotLoadRecordClass)simple.Records.Get(i);
                    var target = (RobotLoadRecordClass)copy.Records.Get(copy.Records.New(record.Type));
                    for (int code = 0; code < RecordValueCodes; code++) target.SetValue(code, record.GetValue(code));
                    for (int code = 0; code < 6 && up != 2 && (record.Type == IRobotLoadRecordType.I_LRT_NODE_FORCE || record.Type == IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE); code += 3)
                    {
                        double[] v = Turned(up, record.GetValue(code), record.GetValue(code + 1), record.GetValue(code + 2));
                        for (int k = 0; k < 3; k++) target.SetValue(code + k, v[k]);
                    }
                    var objects = (RobotSelectionClass)record.Objects;
                    var numbers = record.Type == IRobotLoadRecordType.I_LRT_NODE_FORCE ? nodeNumbers : barNumbers;
                    if (objects.IsAll) target.Objects.FromText("all");
                    else for (int k = 1; k <= objects.Count; k++)
                            if (numbers.ContainsKey(objects.Get(k))) target.Objects.AddOne(numbers[objects.Get(k)]);
                }
            }

            string path = ((RobotStructureMergeDataClass)data).Path;
            if (log.Count > 0 && path != null)
            {
                string logFile = System.IO.Path.ChangeExtension(path, ".log");
                File.WriteAllLines(logFile, log);
                foreach (RobotStructureClass s in new[] { other, this })
                    s.ExtParams.Schemas.Create("Inventor2RobotSchema").SetParam(0, "LogFile", logFile);
            }
        }

        /// <summary>
        /// The axis the frame stands along: 2 (Z) where its supported nodes all lie at its lowest Z above which it
        /// rises, else 1 (Y) or 0 (X) where they do so on that axis; 2 where on none.
        /// </summary>
        private static int UpAxis(RobotStructureClass s)
        {
            var all = s.nodes.All.ToList();
            var supported = all.Where(n => n.HasLabel(IRobotLabelType.I_LT_SUPPORT) == 1).ToList();
            for (int axis = 2; axis >= 0 && supported.Count > 0; axis--)
            {
                Func<RobotNodeClass, double> at = n => axis == 0 ? n.X : axis == 1 ? n.Y : n.Z;
                double low = all.Min(at);
                if (all.Max(at) - low > 1e-6 && supported.All(n => Math.Abs(at(n) - low) < 1e-6)) return axis;
            }
            return 2;
        }

        /// <summary>The vector turned so that the up axis becomes Z: about X for Y (Z becomes -Y), about Y for X (Z becomes -X).</summary>
        private static double[] Turned(int up, double x, double y, double z)
        {
            return up == 1 ? new[] { x, -z, y } : up == 0 ? new[] { -z, y, x } : new[] { x, y, z };
        }

        /// <summary>The value codes of a load record that a merge copies (the project's callers set codes below 32).</summary>
        private const int RecordValueCodes = 32;
    }

    /// <summary>What nodes, bars and objects share: a number, a unique id and their labels by type.</summary>
    public partial class RobotDataObjectClass
    {
        internal RobotStructureClass owner;
        private readonly Dictionary<IRobotLabelType, string> labelNames = new Dictionary<IRobotLabelType, string>();

        internal void Attach(RobotStructureClass structure, int number)
        {
            owner = structure;
            Number = number;
            UniqueId = structure.NextUniqueId();
        }

        public int Number { get; private set; }
        public int UniqueId { get; private set; }

        public IRobotLabel GetLabel(IRobotLabelType type)
        {
            string name, material;
            if (!labelNames.TryGetValue(type, out name)) return null;
            RobotLabelClass label = (RobotLabelClass)owner.LabelServer.Get(type, name);
            // a bar's section, as the bar hands it (a copy), is of the bar's material where the section names none
            RobotBarSectionDataClass section = label == null ? null : label.Data as RobotBarSectionDataClass;
            if (section != null && section.MaterialName == "" && labelNames.TryGetValue(IRobotLabelType.I_LT_MATERIAL, out material))
            {
                label = label.Copy(); // the stored label, shared by bars of other materials, stays as it is
                ((RobotBarSectionDataClass)label.Data).MaterialName = material;
            }
            return label;
        }

        public string GetLabelName(IRobotLabelType type)
        {
            string name;
            return labelNames.TryGetValue(type, out name) ? name : "";
        }

        public int HasLabel(IRobotLabelType type) { return labelNames.ContainsKey(type) ? 1 : 0; }

        public void SetLabel(IRobotLabelType type, string name)
        {
            if (string.IsNullOrEmpty(name)) labelNames.Remove(type);
            else labelNames[type] = name;
        }

        internal void CopyLabelsTo(RobotDataObjectClass other)
        {
            foreach (var l in labelNames) other.labelNames[l.Key] = l.Value;
        }
    }

    /// <summary>A server of numbered objects of one kind.</summary>
    [Serializable]
    public abstract class RobotServerBase<T> where T : RobotDataObjectClass
    {
        protected readonly RobotStructureClass structure;
        protected readonly SortedDictionary<int, T> items = new SortedDictionary<int, T>();

        protected RobotServerBase(RobotStructureClass structure) { this.structure = structure; }

        internal IEnumerable<T> All { get { return items.Values; } }

        internal void Clear() { items.Clear(); }

        protected T Add(int number, T item)
        {
            if (number <= 0) throw new ArgumentOutOfRangeException("number");
            item.Attach(structure, number);
            items[number] = item;
            return item;
        }

        protected T Find(int number)
        {
            T item;
            return items.TryGetValue(number, out item) ? item : null;
        }

        public int FreeNumber { get { return items.Count == 0 ? 1 : items.Keys.Max() + 1; } }

        public int Exist(int number) { return items.ContainsKey(number) ? 1 : 0; }

        public int FindWithId(int uniqueId)
        {
            foreach (var item in items.Values) if (item.UniqueId == uniqueId) return item.Number;
            return 0;
        }

        public IRobotCollection GetAll() { return new RobotCollectionClass(items.Values); }

        public IRobotCollection GetMany(IRobotSelection selection)
        {
            var list = new List<object>();
            for (int i = 1; i <= selection.Count; i++)
            {
                var item = Find(selection.Get(i));
                if (item != null) list.Add(item);
            }
            return new RobotCollectionClass(list);
        }

        public void SetLabel(IRobotSelection selection, IRobotLabelType type, string name)
        {
            for (int i = 1; i <= selection.Count; i++)
            {
                var item = Find(selection.Get(i));
                if (item != null) item.SetLabel(type, name);
            }
        }
    }

    public partial class RobotNodeServerClass : RobotServerBase<RobotNodeClass>
    {
        private readonly RobotNodeRigidLinkServerClass rigidLinks = new RobotNodeRigidLinkServerClass();

        internal RobotNodeServerClass(RobotStructureClass structure) : base(structure) { }

        public void Create(int number, double x, double y, double z)
        {
            Add(number, new RobotNodeClass { X = x, Y = y, Z = z });
        }

        public RobotNode Get(int number) { return Find(number); }

        public RobotNodeRigidLinkServer RigidLinks { get { return rigidLinks; } }
    }

    /// <summary>Rigid links: the slave nodes (as text) and the label of each master node.</summary>
    public partial class RobotNodeRigidLinkServerClass
    {
        private readonly Dictionary<int, KeyValuePair<string, string>> links = new Dictionary<int, KeyValuePair<string, string>>();

        public void Set(int master, string slaves, string label) { links[master] = new KeyValuePair<string, string>(slaves, label); }
    }

    public partial class RobotBarServerClass : RobotServerBase<RobotBarClass>
    {
        internal RobotBarServerClass(RobotStructureClass structure) : base(structure) { }

        public void Create(int number, int startNode, int endNode)
        {
            Add(number, new RobotBarClass { StartNode = startNode, EndNode = endNode });
        }

        public RobotBar Get(int number) { return Find(number); }

        public void SetStructuralType(string bars, IRobotObjectStructuralType type)
        {
            foreach (int n in RobotSelectionClass.ParseText(bars))
            {
                var bar = Find(n);
                if (bar != null) bar.StructuralType = type;
            }
        }
    }

    public partial class RobotNodeClass
    {
    }

    public partial class RobotBarClass
    {
        /// <summary>The local axes of the bar: x along it from start to end, z up-most, y completing them; rotated by Gamma.</summary>
        public void GetLocalMtx(ref double xx, ref double xy, ref double xz, ref double yx, ref double yy, ref double yz, ref double zx, ref double zy, ref double zz)
        {
            var a = (RobotNodeClass)owner.Nodes.Get(StartNode);
            var b = (RobotNodeClass)owner.Nodes.Get(EndNode);
            double[] x = { b.X - a.X, b.Y - a.Y, b.Z - a.Z };
            double len = Math.Sqrt(x[0] * x[0] + x[1] * x[1] + x[2] * x[2]);
            for (int i = 0; i < 3; i++) x[i] /= len;
            // A vertical bar takes the global X as its reference direction, any other the global Z.
            double[] reference = Math.Abs(x[2]) > 0.999999 ? new[] { 1.0, 0, 0 } : new[] { 0, 0, 1.0 };
            double[] y = Cross(reference, x);
            double ylen = Math.Sqrt(y[0] * y[0] + y[1] * y[1] + y[2] * y[2]);
            for (int i = 0; i < 3; i++) y[i] /= ylen;
            double[] z = Cross(x, y);
            double c = Math.Cos(Gamma), s = Math.Sin(Gamma);
            double[] yr = { c * y[0] + s * z[0], c * y[1] + s * z[1], c * y[2] + s * z[2] };
            double[] zr = { c * z[0] - s * y[0], c * z[1] - s * y[1], c * z[2] - s * y[2] };
            xx = x[0]; xy = x[1]; xz = x[2];
            yx = yr[0]; yy = yr[1]; yz = yr[2];
            zx = zr[0]; zy = zr[1]; zz = zr[2];
        }

        private static double[] Cross(double[] u, double[] v)
        {
            return new[] { u[1] * v[2] - u[2] * v[1], u[2] * v[0] - u[0] * v[2], u[0] * v[1] - u[1] * v[0] };
        }

        /// <summary>The bars that make up this bar: a bar that is no super-bar is its own only part.</summary>
        public RobotSelection GetSimpleBars()
        {
            var s = new RobotSelectionClass(IRobotObjectType.I_OT_BAR);
            if (IsSuperBar) foreach (int n in simpleBars) s.AddOne(n);
            else s.AddOne(Number);
            return s;
        }

        private readonly List<int> simpleBars = new List<int>();

        /// <summary>Makes the bar a super-bar of the given bars (the host's model reader does).</summary>
        public void SetSimpleBars(params int[] bars)
        {
            simpleBars.Clear();
            simpleBars.AddRange(bars);
            IsSuperBar = bars.Length > 0;
        }

        public RobotBarEnd Start { get { return new RobotBarEndClass(this, true); } }
        public RobotBarEnd End { get { return new RobotBarEndClass(this, false); } }
    }

    /// <summary>One end of a bar: its node, whose labels it reports.</summary>
    public partial class RobotBarEndClass
    {
        private readonly RobotBarClass bar;
        private readonly bool start;

        internal RobotBarEndClass(RobotBarClass bar, bool start) { this.bar = bar; this.start = start; }

        public int Node { get { return start ? bar.StartNode : bar.EndNode; } }

        private RobotNodeClass NodeObject { get { return (RobotNodeClass)bar.owner?.Nodes.Get(Node); } }

        public string GetLabelName(IRobotLabelType type) { return NodeObject?.GetLabelName(type) ?? ""; }

        public int HasLabel(IRobotLabelType type) { return NodeObject?.HasLabel(type) ?? 0; }
    }

    public partial class RobotObjObjectServerClass : RobotServerBase<RobotObjObjectClass>
    {
        internal RobotObjObjectServerClass(RobotStructureClass structure) : base(structure) { }

        public RobotObjObject Create(int number) { return Add(number, new RobotObjObjectClass()); }

        public void CreateContour(int number, RobotPointsArray points) { Add(number, new RobotObjObjectClass(points, true)); }

        public void CreatePolyline(int number, RobotPointsArray points) { Add(number, new RobotObjObjectClass(points, false)); }

        public RobotObjObject Get(int number) { return Find(number); }
    }

    /// <summary>An object (panel, contour, polyline): its defining points and its parts' attributes.</summary>
    public partial class RobotObjObjectClass
    {
        private readonly RobotObjPartMainClass main;
        private readonly List<RobotObjPartClass> parts = new List<RobotObjPartClass>();

        public RobotObjObjectClass() { main = new RobotObjPartMainClass(this, new RobotPointsArrayClass()); }

        internal RobotObjObjectClass(RobotPointsArray points, bool closed)
        {
            var copy = new RobotPointsArrayClass();
            copy.SetSize(points.Count);
            for (int i = 1; i <= points.Count; i++)
            {
                double x = 0, y = 0, z = 0;
                points.Get(i, ref x, ref y, ref z);
                copy.Set(i, x, y, z);
            }
            main = new RobotObjPartMainClass(this, copy);
            IsClosed = closed;
        }

        internal bool IsClosed { get; private set; }

        private readonly RobotObjMeshClass mesh = new RobotObjMeshClass();

        public RobotObjMesh Mesh { get { return mesh; } }
        public RobotObjPartMain Main { get { return main; } }
        /// <summary>An object is one part at least: its main part is its first (a single-contour panel is one part).</summary>
        public int PartsCount { get { return Math.Max(1, parts.Count); } }

        public RobotObjPart GetPart(int index)
        {
            while (parts.Count < index) parts.Add(new RobotObjPartClass(this));
            return parts[index - 1];
        }

        public void Initialize() { main.TakeGeometryPoints(); }

        public void Update() { }
    }

    public partial class RobotObjPartMainClass
    {
        private readonly RobotObjAttributesClass attribs;
        private readonly RobotPointsArrayClass points;
        private readonly RobotObjEdgeCollectionClass edges = new RobotObjEdgeCollectionClass();

        internal RobotObjPartMainClass(RobotObjObjectClass owner, RobotPointsArrayClass points)
        {
            attribs = new RobotObjAttributesClass(owner);
            this.points = points;
        }

        public RobotObjAttributes Attribs { get { return attribs; } }
        public RobotObjEdgeCollection Edges { get { return edges; } }
        public RobotPointsArray DefPoints { get { return points; } }
    }

    public partial class RobotObjPartClass
    {
        private readonly RobotObjAttributesClass attribs;

        internal RobotObjPartClass(RobotObjObjectClass owner) { attribs = new RobotObjAttributesClass(owner); }

        public RobotObjAttributes Attribs { get { return attribs; } }
    }

    /// <summary>The labels of an object's part are the object's labels.</summary>
    public partial class RobotObjAttributesClass
    {
        private readonly RobotObjObjectClass owner;

        internal RobotObjAttributesClass(RobotObjObjectClass owner) { this.owner = owner; }

        public string GetLabelName(IRobotLabelType type) { return owner.GetLabelName(type); }
        public int HasLabel(IRobotLabelType type) { return owner.HasLabel(type); }
        public void SetLabel(IRobotLabelType type, string name) { owner.SetLabel(type, name); }
    }

    public partial class RobotObjEdgeClass
    {
        private readonly Dictionary<IRobotLabelType, string> labels = new Dictionary<IRobotLabelType, string>();

        public IRobotCollection Path { get { return new RobotCollectionClass(new object[0]); } }

        public void SetLabel(IRobotLabelType type, string name) { labels[type] = name; }
    }

    public partial class RobotFiniteElementServerClass
    {
        private readonly SortedDictionary<int, RobotFiniteElementClass> elements = new SortedDictionary<int, RobotFiniteElementClass>();

        /// <summary>Adds a finite element (the host's model reader does, after meshing).</summary>
        public RobotFiniteElement Add(int number, params int[] nodes)
        {
            var e = new RobotFiniteElementClass { Number = number };
            foreach (int n in nodes) ((RobotFiniteElementNodesClass)e.Nodes).Numbers.AddOne(n);
            elements[number] = e;
            return e;
        }

        public IRobotCollection GetMany(IRobotSelection selection)
        {
            var list = new List<object>();
            for (int i = 1; i <= selection.Count; i++)
            {
                RobotFiniteElementClass e;
                if (elements.TryGetValue(selection.Get(i), out e)) list.Add(e);
            }
            return new RobotCollectionClass(list);
        }
    }

    public partial class RobotFiniteElementNodesClass
    {
        internal readonly RobotNumbersArrayClass Numbers = new RobotNumbersArrayClass();

        public IRobotNumbersArray GetAll { get { return Numbers; } }
    }

    /// <summary>Groups of objects: name, objects (list text) and type description, found in turn by number.</summary>
    public partial class RobotGroupServerClass
    {
        private readonly SortedDictionary<int, string[]> groups = new SortedDictionary<int, string[]>();

        /// <summary>Adds a group (the host's model reader does).</summary>
        public void Add(int number, string name, string objects, string type) { groups[number] = new[] { name, objects, type }; }

        /// <summary>The first group's number, 0 when there is none.</summary>
        public int FindFirst() { return groups.Count == 0 ? 0 : groups.Keys.First(); }

        /// <summary>The number of the group after the given one, 0 after the last.</summary>
        public int FindNext(int number) { return groups.Keys.FirstOrDefault(k => k > number); }

        public void GetContents(int number, ref string name, ref string objects, ref string type)
        {
            var g = groups[number];
            name = g[0];
            objects = g[1];
            type = g[2];
        }
    }

    /// <summary>Nodes and bars gathered first and added to the structure at once by ApplyCache.</summary>
    public partial class RobotStructureCacheClass
    {
        internal readonly SortedDictionary<int, double[]> CachedNodes = new SortedDictionary<int, double[]>();
        internal readonly List<CachedBar> CachedBars = new List<CachedBar>();

        [Serializable]
        internal class CachedBar
        {
            public int Number, StartNode, EndNode;
            public string Section, Material;
            public double Gamma;
        }

        public int EnsureNodeExist(double x, double y, double z)
        {
            const double tolerance = 1e-6;
            foreach (var n in CachedNodes)
                if (Math.Abs(n.Value[0] - x) < tolerance && Math.Abs(n.Value[1] - y) < tolerance && Math.Abs(n.Value[2] - z) < tolerance)
                    return n.Key;
            int number = CachedNodes.Count + 1;
            CachedNodes[number] = new[] { x, y, z };
            return number;
        }

        public void AddBar(int number, int startNode, int endNode, string section, string material, double gamma)
        {
            CachedBars.Add(new CachedBar { Number = number, StartNode = startNode, EndNode = endNode, Section = section, Material = material, Gamma = gamma });
        }
    }

    /// <summary>A second structure read from a project file (or the frame-analysis add-in's export, Robot.FrameImport.cs), to merge into the open one.</summary>
    public partial class RobotStructureMergeDataClass
    {
        private RobotStructureClass structure = new RobotStructureClass();

        public RobotStructure Structure { get { return structure; } }

        /// <summary>The file loaded last.</summary>
        internal string Path { get; private set; }

        public void LoadStructure(string path)
        {
            Path = path;
            if (IsFrameFile(path)) { structure = ReadFrame(path); return; }
            using (var stream = File.OpenRead(path))
                structure = ((RobotProjectState)new BinaryFormatter().Deserialize(stream)).Structure;
        }
    }
}
