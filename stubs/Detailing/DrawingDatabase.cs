// Stand-in for the running detailing host (the AutoCAD-based structural detailing program) and its drawing
// database: a plain in-memory list of entities with their attributes. A model reader makes the running host
// with DetailingHost.Start(), adds entities with DetailingHost.Current.Database.Add(...), and hands the
// application objects (DotAutoCAD/DotRcad, or the COM ones ComAutoCAD/ComRcad) to the code it starts.
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.SOLRADEX.Common;

namespace Autodesk.SOLRADEX.StandIn
{
    /// <summary>The running host: one drawing database and the application objects that reach it.</summary>
    public class DetailingHost
    {
        public static DetailingHost Current { get; private set; }

        public DrawingDatabase Database { get; private set; }

        public Root.IRbctDotAutoCAD DotAutoCAD { get; private set; }
        public Root.IRbctDotRcad DotRcad { get; private set; }
        /// <summary>Both .NET application objects at once (what the reinforcement library's SetCad takes).</summary>
        public Root.IRbctDotCad DotCad { get; private set; }
        public RBCTCOMSERVERLib.RbctAutoCAD ComAutoCAD { get; private set; }
        public RBCTCOMSERVERLib.RbctRcad ComRcad { get; private set; }

        /// <summary>Which module the open drawing belongs to: "RBCS" (steel), "RBCR" (reinforcement), "RBCX" (formwork).</summary>
        public string DrawingModule { get; set; }

        /// <summary>The defaults the host keeps in its registry for new objects, by object kind (RBCS_OBJ_BOLT ...).</summary>
        public Dictionary<string, DataBag> RegistryDefaults { get; private set; }

        /// <summary>Starts the host with an empty drawing (module: "RBCS", "RBCR" or "RBCX") and makes it the current one.</summary>
        public static DetailingHost Start(string drawingModule = "RBCR", string drawingPath = "Drawing1.dwg")
        {
            DetailingHost h = new DetailingHost();
            h.DrawingModule = drawingModule;
            h.RegistryDefaults = new Dictionary<string, DataBag>();
            h.Database = new DrawingDatabase(drawingPath);
            h.DotAutoCAD = new Root.IRbctDotAutoCAD(h);
            h.DotRcad = new Root.IRbctDotRcad(h);
            h.DotCad = new Root.IRbctDotCad(h);
            h.ComAutoCAD = new RBCTCOMSERVERLib.RbctAutoCAD(h);
            h.ComRcad = new RBCTCOMSERVERLib.RbctRcad(h);
            Current = h;
            return h;
        }
    }

    /// <summary>A value store: parameters by key, each a list of values (index -1 is the first one).</summary>
    public class ValueBag
    {
        private readonly Dictionary<string, List<object>> values = new Dictionary<string, List<object>>();

        public static string Key(object k)
        {
            if (k is string) return (string)k;
            if (k is Enum || k is int || k is long || k is short) return "#" + Convert.ToInt64(k).ToString(CultureInfo.InvariantCulture);
            return Convert.ToString(k, CultureInfo.InvariantCulture);
        }

        public IEnumerable<string> Keys { get { return values.Keys; } }

        public bool Has(object key) { return values.ContainsKey(Key(key)); }

        public object Get(object key, int index = -1)
        {
            List<object> l;
            if (!values.TryGetValue(Key(key), out l)) return null;
            int i = index < 0 ? 0 : index;
            return i < l.Count ? l[i] : null;
        }

        public T Get<T>(object key, int index = -1)
        {
            object v = Get(key, index);
            if (v == null) return default(T);
            if (v is T) return (T)v;
            try { return (T)Convert.ChangeType(v, typeof(T), CultureInfo.InvariantCulture); }
            catch (InvalidCastException) { return default(T); }
            catch (FormatException) { return default(T); }
        }

        public bool Set(object key, object value, int index = -1)
        {
            string k = Key(key);
            List<object> l;
            if (!values.TryGetValue(k, out l)) values[k] = l = new List<object>();
            int i = index < 0 ? 0 : index;
            while (l.Count <= i) l.Add(null);
            l[i] = value;
            return true;
        }

        public int Count(object key)
        {
            List<object> l;
            return values.TryGetValue(Key(key), out l) ? l.Count : 0;
        }

        public bool SetCount(object key, int n)
        {
            string k = Key(key);
            List<object> l;
            if (!values.TryGetValue(k, out l)) values[k] = l = new List<object>();
            while (l.Count < n) l.Add(null);
            if (l.Count > n) l.RemoveRange(n, l.Count - n);
            return true;
        }
    }

    /// <summary>An object's data: named attributes, each a list of value bags.</summary>
    public class DataBag
    {
        private readonly Dictionary<string, List<ValueBag>> attributes = new Dictionary<string, List<ValueBag>>();

        public DataBag(string name = "") { Name = name; }

        public string Name { get; set; }

        public IEnumerable<string> AttributeKeys { get { return attributes.Keys; } }

        public ValueBag Attribute(object key, int index = -1)
        {
            string k = ValueBag.Key(key);
            List<ValueBag> l;
            if (!attributes.TryGetValue(k, out l)) attributes[k] = l = new List<ValueBag>();
            int i = index < 0 ? 0 : index;
            while (l.Count <= i) l.Add(new ValueBag());
            return l[i];
        }

        public int Count(object key)
        {
            List<ValueBag> l;
            return attributes.TryGetValue(ValueBag.Key(key), out l) ? l.Count : 0;
        }

        /// <summary>Sets each value of this data (of every attribute and parameter, at its index) in the other data.</summary>
        public void CopyInto(DataBag other)
        {
            foreach (KeyValuePair<string, List<ValueBag>> attribute in attributes)
                for (int i = 0; i < attribute.Value.Count; i++)
                    foreach (string key in attribute.Value[i].Keys)
                    {
                        other.Attribute(attribute.Key, i).SetCount(key, attribute.Value[i].Count(key));
                        for (int k = 0; k < attribute.Value[i].Count(key); k++)
                            other.Attribute(attribute.Key, i).Set(key, attribute.Value[i].Get(key, k), k);
                    }
        }

        public bool SetCount(object key, int n)
        {
            string k = ValueBag.Key(key);
            List<ValueBag> l;
            if (!attributes.TryGetValue(k, out l)) attributes[k] = l = new List<ValueBag>();
            while (l.Count < n) l.Add(new ValueBag());
            if (l.Count > n) l.RemoveRange(n, l.Count - n);
            return true;
        }
    }

    /// <summary>One entity of the drawing: a CAD entity (line, text, ...) or a module object (profile, bar, wall ...).</summary>
    public class DrawingEntity
    {
        public int Id { get; internal set; }
        public string Handle { get; internal set; }
        /// <summary>The class name the CAD reports (e.g. "AcDbLine", "RbCSMdlProfile").</summary>
        public string ObjectName { get; set; }
        /// <summary>The module object type (the name of the eRBC*_OBJ member, or a CAD kind).</summary>
        public string Kind { get; set; }
        public DataBag Data { get; set; }
        public List<double[]> Points { get; private set; }
        public string Text { get; set; }
        public string Layer { get; set; }
        public int Color { get; set; }
        public string Linetype { get; set; }
        public double LinetypeScale { get; set; }
        /// <summary>Plain named values (radius, height, pattern ...).</summary>
        public Dictionary<string, object> Values { get; private set; }
        public List<int> Members { get; private set; }

        public DrawingEntity()
        {
            Data = new DataBag();
            Points = new List<double[]>();
            Values = new Dictionary<string, object>();
            Members = new List<int>();
            Layer = "0";
            Linetype = "ByLayer";
            LinetypeScale = 1.0;
        }

        public void Move(double[] from, double[] to)
        {
            for (int i = 0; i < Points.Count; i++)
                for (int k = 0; k < 3 && k < Points[i].Length; k++)
                    Points[i][k] += to[k] - from[k];
            // a reinforcement object moves with the places its data holds
            foreach (double[] p in DataPoints())
                for (int i = 0; i < p.Length; i++)
                    p[i] += to[i % 3] - from[i % 3];
        }

        /// <summary>Whether the entity has a place of its own: points, or places in its data.</summary>
        public bool HasPlaces { get { return Points.Count > 0 || DataPoints().GetEnumerator().MoveNext(); } }

        /// <summary>The places a reinforcement object's data holds (points, boundary, start, end, centre), x y z each.</summary>
        private IEnumerable<double[]> DataPoints()
        {
            foreach (string a in Data.AttributeKeys)
                for (int i = 0; i < Data.Count(a); i++)
                    foreach (string k in new[] { "POINTS", "POINT", "STARTPOINT", "ENDPOINT", "CENTER", "BOUNDARY", "RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT" })
                        for (int j = 0; j < Data.Attribute(a, i).Count(k); j++)
                            if (Data.Attribute(a, i).Get(k, j) is double[])
                                yield return (double[])Data.Attribute(a, i).Get(k, j);
        }

        public void Rotate(double[] center, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            foreach (double[] p in Points)
            {
                double x = p[0] - center[0], y = p[1] - center[1];
                p[0] = center[0] + c * x - s * y;
                p[1] = center[1] + s * x + c * y;
            }
        }

        public void GetBoundingBox(out double[] min, out double[] max)
        {
            min = new double[3]; max = new double[3];
            List<double[]> points = new List<double[]>(Points);
            foreach (double[] p in DataPoints())
                for (int i = 0; i + 2 < p.Length; i += 3)
                    points.Add(new[] { p[i], p[i + 1], p[i + 2] });
            for (int i = 0; i < points.Count; i++)
                for (int k = 0; k < 3; k++)
                {
                    double v = k < points[i].Length ? points[i][k] : 0.0;
                    if (i == 0 || v < min[k]) min[k] = v;
                    if (i == 0 || v > max[k]) max[k] = v;
                }
            // a circle reaches its radius round its centre
            double r = Values.ContainsKey("Radius") ? Convert.ToDouble(Values["Radius"], CultureInfo.InvariantCulture) : 0.0;
            for (int k = 0; k < 2; k++) { min[k] -= r; max[k] += r; }
        }
    }

    /// <summary>The drawing database: entities by id, plus the settings and tables the modules keep in a drawing.</summary>
    public class DrawingDatabase
    {
        private readonly List<DrawingEntity> entities = new List<DrawingEntity>();
        private int nextId = 1;

        public DrawingDatabase(string path)
        {
            FullName = path;
            Variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            Variables["MEASUREMENT"] = (short)1;
            Variables["DIMTXT"] = 2.5;
            Variables["LUNITS"] = (short)2;
            Variables["DIMGAP"] = 0.625;
            Variables["DIMEXO"] = 0.625;
            Settings = new DataBag("SETTINGS");
            WorkUnit = "cm";
            Log = new List<string>();
            Input = new Queue<object>();
            PickFirst = new List<int>();
            LineTypes = new List<string> { "CONTINUOUS", "ByLayer", "ByBlock" };
            TextStyles = new List<string> { "STANDARD" };
            DataPath = System.IO.Path.GetTempPath();
            CopyHolder = new Steel.IRbCSDotConnectionCopyHolder();
            Materials = new List<string[]>();
            Sections = new List<string[]>();
            BarNorm = new BarNormTable();
            NetNorm = new NetNormTable();
        }

        /// <summary>The bar norm table (steel grades, diameters, bends and hooks) of the reinforcement module.</summary>
        public BarNormTable BarNorm { get; private set; }
        /// <summary>The wire-fabric norm table of the reinforcement module.</summary>
        public NetNormTable NetNorm { get; private set; }

        /// <summary>Scripted user input, answered in order: entity ids for picks (an int[] for a multiple pick),
        /// strings, numbers or double[3] points. An empty queue answers like Esc.</summary>
        public Queue<object> Input { get; private set; }
        /// <summary>Ids of the entities selected before the command starts.</summary>
        public List<int> PickFirst { get; private set; }
        public List<string> LineTypes { get; private set; }
        public List<string> TextStyles { get; private set; }
        /// <summary>Folder of the host's data files (catalogues, bar databases).</summary>
        public string DataPath { get; set; }
        /// <summary>The connection copy state of the steel module.</summary>
        public Steel.IRbCSDotConnectionCopyHolder CopyHolder { get; private set; }
        /// <summary>Steel material dictionary: {database name, material name, object type or ""}.</summary>
        public List<string[]> Materials { get; private set; }
        /// <summary>Steel profile section storage: {database name, section name, section type id}.</summary>
        public List<string[]> Sections { get; private set; }

        public string FullName { get; set; }
        /// <summary>System variables of the drawing (MEASUREMENT, DIMTXT ...).</summary>
        public Dictionary<string, object> Variables { get; private set; }
        /// <summary>Job settings and preferences the modules keep in the drawing.</summary>
        public DataBag Settings { get; private set; }
        /// <summary>The work unit of lengths ("cm", "mm", "m", "in").</summary>
        public string WorkUnit { get; set; }
        /// <summary>Command-line text that the code prints and commands that it sends.</summary>
        public List<string> Log { get; private set; }

        public IList<DrawingEntity> Entities { get { return entities.AsReadOnly(); } }

        /// <summary>Adds an entity of a kind (an eRBC*_OBJ member name or a CAD kind) and returns it.</summary>
        public DrawingEntity Add(string kind, string objectName = null, DataBag data = null)
        {
            DrawingEntity e = new DrawingEntity();
            e.Id = nextId++;
            e.Handle = e.Id.ToString("X", CultureInfo.InvariantCulture);
            e.Kind = kind;
            e.ObjectName = objectName ?? kind;
            if (data != null) e.Data = data;
            entities.Add(e);
            return e;
        }

        public DrawingEntity Get(int id)
        {
            foreach (DrawingEntity e in entities) if (e.Id == id) return e;
            return null;
        }

        public DrawingEntity GetByHandle(string handle)
        {
            foreach (DrawingEntity e in entities) if (e.Handle == handle) return e;
            return null;
        }

        public bool Remove(int id)
        {
            DrawingEntity e = Get(id);
            return e != null && entities.Remove(e);
        }

        public List<DrawingEntity> OfKind(string kind)
        {
            return entities.FindAll(e => e.Kind == kind);
        }
    }
}
