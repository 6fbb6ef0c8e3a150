// Stand-in for the core services of the detailing host (Autodesk.SOLRADEX.Root, the "Rbct" .NET API: the CAD
// application, documents, entities, groups, selection sets, object data and units). The host's interfaces are
// plain classes here, doing in-memory work on the stand-in drawing database (DrawingDatabase.cs).
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.StandIn;

namespace Autodesk.SOLRADEX.Root
{
    /// <summary>The CAD application.</summary>
    public class IRbctDotAutoCAD
    {
        internal readonly DetailingHost Host;
        private readonly IRbctDotAcadDocument document;

        internal IRbctDotAutoCAD(DetailingHost host)
        {
            Host = host;
            document = new IRbctDotAcadDocument(host);
        }

        public IRbctDotAcadDocument ActiveDocument { get { return document; } }
        public IRbctDotAcadDocuments Documents { get { return new IRbctDotAcadDocuments(Host); } }
        public void Update() { }
    }

    public class IRbctDotAcadDocuments
    {
        private readonly DetailingHost host;
        internal IRbctDotAcadDocuments(DetailingHost host) { this.host = host; }
        /// <summary>
        /// Count is fixed at 1 and Item ignores its index in this stub, always giving the one
        /// active document, whereas the application's collection holds each open drawing.
        /// </summary>
        public int Count { get { return 1; } }
        public IRbctDotAcadDocument Item(object index) { return host.DotAutoCAD.ActiveDocument; }
        public IRbctDotAcadDocument Open(string path, object readOnly, object password)
        {
            // Open here only stores the path as the drawing's name and hands back the same
            // document without reading any file, unlike the application, which opens the drawing
            // at that path.
            host.Database.FullName = path;
            return host.DotAutoCAD.ActiveDocument;
        }
    }

    public class IRbctDotAcadDocument
    {
        internal readonly DetailingHost Host;
        private readonly Dictionary<string, IRbctDotAcadSelectionSet> selectionSets = new Dictionary<string, IRbctDotAcadSelectionSet>();

        internal IRbctDotAcadDocument(DetailingHost host) { Host = host; }

        internal DrawingDatabase Db { get { return Host.Database; } }

        public string FullName { get { return Db.FullName; } }
        public void Activate() { }
        public object GetVariable(string name)
        {
            object v;
            return Db.Variables.TryGetValue(name, out v) ? v : 0.0;
        }
        public void Regen(eRBCT_ACREGENTYPE type) { }
        public void SendCommand(string command) { Db.Log.Add(command); }

        public IRbctDotAcadModelSpace ModelSpace { get { return new IRbctDotAcadModelSpace(this); } }
        public IRbctDotAcadUtility Utility { get { return new IRbctDotAcadUtility(this); } }
        public IRbctDotAcadGroups Groups { get { return new IRbctDotAcadGroups(this); } }
        public IRbctDotAcadLineTypes LineTypes { get { return new IRbctDotAcadLineTypes(this); } }
        public IRbctDotAcadTextStyles TextStyles { get { return new IRbctDotAcadTextStyles(this); } }
        public IRbctDotAcadSelectionSets SelectionSets { get { return new IRbctDotAcadSelectionSets(this, selectionSets); } }

        /// <summary>The entities that the user has picked before the command (see DetailingHost input).</summary>
        public IRbctDotAcadSelectionSet ActiveSelectionSet
        {
            get
            {
                IRbctDotAcadSelectionSet s = new IRbctDotAcadSelectionSet(this);
                foreach (int id in Db.PickFirst) s.AddId(id);
                return s;
            }
        }

        public IRbctDotAcadObject ObjectIdToObject(int id)
        {
            DrawingEntity e = Db.Get(id);
            return e == null ? null : IRbctDotAcadObject.Wrap(this, e);
        }
    }

    /// <summary>User input of the CAD; answers come from the host's scripted input queue (DrawingDatabase.Input).</summary>
    public class IRbctDotAcadUtility
    {
        private readonly IRbctDotAcadDocument doc;
        internal IRbctDotAcadUtility(IRbctDotAcadDocument doc) { this.doc = doc; }

        private object Next(string prompt)
        {
            doc.Db.Log.Add(prompt);
            if (doc.Db.Input.Count == 0)
                throw new System.Runtime.InteropServices.COMException("User input canceled", unchecked((int)0x80020009));
            return doc.Db.Input.Dequeue();
        }

        public void GetEntity(ref object entity, ref object pickedPoint, object prompt = null)
        {
            object v = Next(Convert.ToString(prompt));
            DrawingEntity e = doc.Db.Get(Convert.ToInt32(v, CultureInfo.InvariantCulture));
            if (e == null) throw new System.Runtime.InteropServices.COMException("No entity", unchecked((int)0x80020009));
            entity = IRbctDotAcadObject.Wrap(doc, e);
            pickedPoint = e.Points.Count > 0 ? (double[])e.Points[0].Clone() : new double[3];
        }

        public string GetString(int allowSpaces, object prompt = null) { return Convert.ToString(Next(Convert.ToString(prompt)), CultureInfo.InvariantCulture); }
        public string GetKeyword(object prompt = null) { return Convert.ToString(Next(Convert.ToString(prompt)), CultureInfo.InvariantCulture); }
        public double GetReal(object prompt = null) { return Convert.ToDouble(Next(Convert.ToString(prompt)), CultureInfo.InvariantCulture); }
        public object GetPoint(object basePoint = null, object prompt = null) { return Next(Convert.ToString(prompt)); }
        public void InitializeUserInput(int bits, object keywords = null) { }
    }

    public class IRbctDotAcadObject
    {
        internal readonly IRbctDotAcadDocument Doc;
        internal readonly DrawingEntity Entity;

        internal IRbctDotAcadObject(IRbctDotAcadDocument doc, DrawingEntity entity) { Doc = doc; Entity = entity; }

        internal static IRbctDotAcadObject Wrap(IRbctDotAcadDocument doc, DrawingEntity e)
        {
            switch (e.ObjectName)
            {
                case "AcDbLine": return new IRbctDotAcadLine(doc, e);
                case "AcDbPolyline": return new IRbctDotAcadPolyline(doc, e);
                case "AcDbText": return new IRbctDotAcadText(doc, e);
                case "AcDbCircle": return new IRbctDotAcadCircle(doc, e);
                case "AcDbHatch": return new IRbctDotAcadHatch(doc, e);
                case "AcDbAlignedDimension": return new IRbctDotAcadDimAligned(doc, e);
                case "AcDbGroup": return new IRbctDotAcadGroup(doc, e);
                default:
                    if (e.ObjectName.StartsWith("Rbcr", StringComparison.Ordinal)) return new IRbctDotRbcrRcadEntity(doc, e);
                    return new IRbctDotAcadEntity(doc, e);
            }
        }

        public int ObjectID { get { return Entity == null ? 0 : Entity.Id; } }
        public string ObjectName { get { return Entity.ObjectName; } }
        public void Delete() { Doc.Db.Remove(Entity.Id); }
    }

    public class IRbctDotAcadEntity : IRbctDotAcadObject
    {
        internal IRbctDotAcadEntity(IRbctDotAcadDocument doc, DrawingEntity entity) : base(doc, entity) { }

        public eRBCT_ACADCOLOR Color { get { return (eRBCT_ACADCOLOR)Entity.Color; } set { Entity.Color = (int)value; } }
        public string Layer { get { return Entity.Layer; } set { Entity.Layer = value; } }
        public string Linetype { get { return Entity.Linetype; } set { Entity.Linetype = value; } }
        public double LinetypeScale { get { return Entity.LinetypeScale; } set { Entity.LinetypeScale = value; } }
        public void Update() { }
        public void Move(object from, object to) { Entity.Move((double[])from, (double[])to); }
        public void GetBoundingBox(ref object min, ref object max)
        {
            double[] a, b;
            Entity.GetBoundingBox(out a, out b);
            min = a; max = b;
        }
    }

    public class IRbctDotAcadLine : IRbctDotAcadEntity
    {
        internal IRbctDotAcadLine(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public class IRbctDotAcadPolyline : IRbctDotAcadEntity
    {
        internal IRbctDotAcadPolyline(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public class IRbctDotAcadCircle : IRbctDotAcadEntity
    {
        internal IRbctDotAcadCircle(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public class IRbctDotAcadDimAligned : IRbctDotAcadEntity
    {
        internal IRbctDotAcadDimAligned(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public class IRbctDotAcadText : IRbctDotAcadEntity
    {
        internal IRbctDotAcadText(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }

        public eRBCT_ACALIGMENT Alignment
        {
            get { object v; return Entity.Values.TryGetValue("Alignment", out v) ? (eRBCT_ACALIGMENT)v : default(eRBCT_ACALIGMENT); }
            set { Entity.Values["Alignment"] = value; }
        }

        public object TextAlignmentPoint
        {
            get { object v; return Entity.Values.TryGetValue("TextAlignmentPoint", out v) ? v : Entity.Points[0]; }
            set { Entity.Values["TextAlignmentPoint"] = value; }
        }
    }

    public class IRbctDotAcadHatch : IRbctDotAcadEntity
    {
        internal IRbctDotAcadHatch(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }

        public double PatternAngle { get { return Convert.ToDouble(Entity.Values["PatternAngle"]); } set { Entity.Values["PatternAngle"] = value; } }
        public double PatternScale { get { return Convert.ToDouble(Entity.Values["PatternScale"]); } set { Entity.Values["PatternScale"] = value; } }

        public void AppendOuterLoop(object loop)
        {
            foreach (object o in (Array)loop)
            {
                IRbctDotAcadEntity b = o as IRbctDotAcadEntity;
                if (b != null) Entity.Members.Add(b.ObjectID);
            }
        }

        public void Evaluate() { }
    }

    /// <summary>A block of entities (the model space is one).</summary>
    public class IRbctDotAcadBlock
    {
        internal readonly IRbctDotAcadDocument Doc;
        internal IRbctDotAcadBlock(IRbctDotAcadDocument doc) { Doc = doc; }

        private DrawingEntity New(string objectName, params object[] points)
        {
            DrawingEntity e = Doc.Db.Add(objectName, objectName);
            foreach (object p in points) e.Points.Add(ToPoint(p));
            return e;
        }

        internal static double[] ToPoint(object p)
        {
            double[] a = p as double[];
            double[] r = new double[3];
            if (a != null) Array.Copy(a, r, Math.Min(3, a.Length));
            return r;
        }

        public IRbctDotAcadLine AddLine(object start, object end) { return new IRbctDotAcadLine(Doc, New("AcDbLine", start, end)); }

        public IRbctDotAcadPolyline AddPolyline(object vertices)
        {
            DrawingEntity e = New("AcDbPolyline");
            double[] v = (double[])vertices;
            for (int i = 0; i + 2 < v.Length; i += 3) e.Points.Add(new[] { v[i], v[i + 1], v[i + 2] });
            return new IRbctDotAcadPolyline(Doc, e);
        }

        public IRbctDotAcadCircle AddCircle(object center, double radius)
        {
            DrawingEntity e = New("AcDbCircle", center);
            e.Values["Radius"] = radius;
            return new IRbctDotAcadCircle(Doc, e);
        }

        public IRbctDotAcadText AddText(string text, object insertionPoint, double height)
        {
            DrawingEntity e = New("AcDbText", insertionPoint);
            e.Text = text;
            e.Values["Height"] = height;
            return new IRbctDotAcadText(Doc, e);
        }

        public IRbctDotAcadDimAligned AddDimAligned(object start, object end, object textPosition)
        {
            return new IRbctDotAcadDimAligned(Doc, New("AcDbAlignedDimension", start, end, textPosition));
        }

        public IRbctDotAcadHatch AddHatch(int patternType, string patternName, bool associativity)
        {
            DrawingEntity e = New("AcDbHatch");
            e.Values["PatternName"] = patternName;
            e.Values["PatternAngle"] = 0.0;
            e.Values["PatternScale"] = 1.0;
            return new IRbctDotAcadHatch(Doc, e);
        }
    }

    public class IRbctDotAcadModelSpace : IRbctDotAcadBlock
    {
        internal IRbctDotAcadModelSpace(IRbctDotAcadDocument doc) : base(doc) { }
    }

    public class IRbctDotAcadGroup : IRbctDotAcadObject
    {
        internal IRbctDotAcadGroup(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }

        public int Count { get { return Entity.Members.Count; } }

        public IRbctDotAcadEntity Item(object index)
        {
            int i = Convert.ToInt32(index, CultureInfo.InvariantCulture);
            DrawingEntity e = Doc.Db.Get(Entity.Members[i - 1 < 0 ? 0 : i - 1]);
            return e == null ? null : (IRbctDotAcadObject.Wrap(Doc, e) as IRbctDotAcadEntity);
        }

        public void AppendItems(object items)
        {
            foreach (object o in (Array)items)
            {
                IRbctDotAcadObject a = o as IRbctDotAcadObject;
                if (a != null && !Entity.Members.Contains(a.ObjectID)) Entity.Members.Add(a.ObjectID);
            }
        }

        public void RemoveItems(object items)
        {
            foreach (object o in (Array)items)
            {
                IRbctDotAcadObject a = o as IRbctDotAcadObject;
                if (a != null) Entity.Members.Remove(a.ObjectID);
            }
        }

        public void Update() { }
    }

    public class IRbctDotAcadGroups
    {
        private readonly IRbctDotAcadDocument doc;
        internal IRbctDotAcadGroups(IRbctDotAcadDocument doc) { this.doc = doc; }

        public IRbctDotAcadGroup Item(object index)
        {
            List<DrawingEntity> l = doc.Db.OfKind("GROUP");
            if (index is string)
            {
                // a name that no group has gives null
                DrawingEntity e = l.Find(g => string.Equals(g.Text, (string)index, StringComparison.OrdinalIgnoreCase));
                return e == null ? null : new IRbctDotAcadGroup(doc, e);
            }
            return new IRbctDotAcadGroup(doc, l[Convert.ToInt32(index, CultureInfo.InvariantCulture)]);
        }

        public IRbctDotAcadGroup Add(string name)
        {
            DrawingEntity e = doc.Db.Add("GROUP", "AcDbGroup");
            e.Text = name;
            return new IRbctDotAcadGroup(doc, e);
        }
    }

    public class IRbctDotAcadLineType
    {
        public string Name { get; internal set; }
    }

    public class IRbctDotAcadLineTypes
    {
        private readonly IRbctDotAcadDocument doc;
        internal IRbctDotAcadLineTypes(IRbctDotAcadDocument doc) { this.doc = doc; }

        public int Count { get { return doc.Db.LineTypes.Count; } }
        public IRbctDotAcadLineType Item(object index) { return new IRbctDotAcadLineType { Name = doc.Db.LineTypes[Convert.ToInt32(index, CultureInfo.InvariantCulture)] }; }
        public void Load(string name, string file) { if (!doc.Db.LineTypes.Contains(name)) doc.Db.LineTypes.Add(name); }
    }

    public class IRbctDotAcadTextStyle
    {
        internal string Name { get; set; }
        internal string Font { get; private set; }
        public void SetFont(string typeface, bool bold, bool italic, int charset, int pitchAndFamily) { Font = typeface; }
    }

    public class IRbctDotAcadTextStyles
    {
        private readonly IRbctDotAcadDocument doc;
        internal IRbctDotAcadTextStyles(IRbctDotAcadDocument doc) { this.doc = doc; }

        public IRbctDotAcadTextStyle Item(object name)
        {
            string n = Convert.ToString(name, CultureInfo.InvariantCulture);
            if (!doc.Db.TextStyles.Contains(n)) throw new ArgumentException("No text style " + n);
            return new IRbctDotAcadTextStyle { Name = n };
        }

        public IRbctDotAcadTextStyle Add(string name)
        {
            if (!doc.Db.TextStyles.Contains(name)) doc.Db.TextStyles.Add(name);
            return new IRbctDotAcadTextStyle { Name = name };
        }
    }

    public class IRbctDotAcadSelectionSet
    {
        private readonly IRbctDotAcadDocument doc;
        private readonly List<int> ids = new List<int>();

        private readonly Dictionary<string, IRbctDotAcadSelectionSet> owner;
        private readonly string name;

        internal IRbctDotAcadSelectionSet(IRbctDotAcadDocument doc, Dictionary<string, IRbctDotAcadSelectionSet> owner = null, string name = null)
        {
            this.doc = doc; this.owner = owner; this.name = name;
        }

        internal void AddId(int id) { if (!ids.Contains(id)) ids.Add(id); }

        public int Count { get { return ids.Count; } }


        public IRbctDotAcadEntity Item(object index)
        {
            DrawingEntity e = doc.Db.Get(ids[Convert.ToInt32(index, CultureInfo.InvariantCulture)]);
            return e == null ? null : IRbctDotAcadObject.Wrap(doc, e) as IRbctDotAcadEntity;
        }

        public void Clear() { ids.Clear(); }
        /// <summary>Empties the set and removes it from the document's named sets.</summary>
        public void Delete()
        {
            ids.Clear();
            if (owner != null && name != null) owner.Remove(name);
        }

        /// <summary>The user's pick: the ids queued in the host's input, as one int[] answer.</summary>
        public void SelectOnScreen(object filterType = null, object filterData = null)
        {
            if (doc.Db.Input.Count == 0) return;
            object v = doc.Db.Input.Dequeue();
            IEnumerable<int> picked = v as IEnumerable<int> ?? new[] { Convert.ToInt32(v, CultureInfo.InvariantCulture) };
            foreach (int id in picked) AddId(id);
        }

        public void Select(eRBCT_ACSELECT mode, object p1 = null, object p2 = null, object filterType = null, object filterData = null)
        {
            // Select ignores its mode, points and filters here and adds every entity of the
            // drawing, whereas in the application the mode and filter decide which entities are
            // selected.
            foreach (DrawingEntity e in doc.Db.Entities) AddId(e.Id);
        }
    }

    public class IRbctDotAcadSelectionSets
    {
        private readonly IRbctDotAcadDocument doc;
        private readonly Dictionary<string, IRbctDotAcadSelectionSet> sets;
        internal IRbctDotAcadSelectionSets(IRbctDotAcadDocument doc, Dictionary<string, IRbctDotAcadSelectionSet> sets) { this.doc = doc; this.sets = sets; }

        public IRbctDotAcadSelectionSet Add(string name)
        {
            if (sets.ContainsKey(name)) throw new ArgumentException("Selection set exists: " + name);
            return sets[name] = new IRbctDotAcadSelectionSet(doc, sets, name);
        }
    }

    /// <summary>Access to both application objects at once.</summary>
    public class IRbctDotCad
    {
        private readonly DetailingHost host;
        internal IRbctDotCad(DetailingHost host) { this.host = host; }
        public IRbctDotAutoCAD GetAutoCAD() { return host.DotAutoCAD; }
        public IRbctDotRcad GetRcad() { return host.DotRcad; }
    }

    /// <summary>An object's data (common module): attributes by name.</summary>
    public class IRbctDotData
    {
        internal readonly DataBag Bag;
        public IRbctDotData(DataBag bag) { Bag = bag; }
        public IRbctDotAttribute GetAttribute(object attribute, int index = -1) { return new IRbctDotAttribute(Bag.Attribute(attribute, index)); }
        public bool SetAttributeNumber(object attribute, int number) { return Bag.SetCount(attribute, number); }
    }

    public class IRbctDotAttribute
    {
        internal readonly ValueBag Values;
        public IRbctDotAttribute(ValueBag values) { Values = values; }

        public double GetDoubleValue(object parameter, int index = -1) { return Values.Get<double>(parameter, index); }
        public IRbctDotData GetDataPointerValue(object parameter, int index = -1)
        {
            DataBag d = Values.Get<DataBag>(parameter, index);
            if (d == null) Values.Set(parameter, d = new DataBag(ValueBag.Key(parameter)), index);
            return new IRbctDotData(d);
        }

        public bool SetDoubleValue(object parameter, double value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetLongValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetStringValue(object parameter, string value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetPoint3dValue(object parameter, RbctDotPoint3d value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetObjectIdValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index); }
    }

    /// <summary>Opens one object of the drawing for reading or writing its data, or creates one.</summary>
    public class IRbctDotDbEditor
    {
        internal readonly DrawingDatabase Db;
        internal readonly string Kind;
        internal readonly string ObjectName;
        internal DataBag Data;
        internal int Id;

        public IRbctDotDbEditor(DrawingDatabase db, string kind, string objectName)
        {
            Db = db; Kind = kind; ObjectName = objectName;
            Data = new DataBag(kind);
        }

        public void SetId(int id) { Id = id; }

        public bool Open(bool forWrite = false)
        {
            DrawingEntity e = Db.Get(Id);
            if (e == null) return false;
            Data = e.Data;
            return true;
        }

        public bool Close() { return true; }

        /// <summary>Adds a new object made of the editor's data; returns its id.</summary>
        public int Create()
        {
            DrawingEntity e = Db.Add(Kind, ObjectName, Data);
            Id = e.Id;
            return e.Id;
        }

        public bool Refresh() { return Db.Get(Id) != null; }
        public IRbctDotData GetData() { return new IRbctDotData(Data); }
    }

    public class IRbctDotIterator
    {
        private readonly List<int> ids;
        private int pos;
        public IRbctDotIterator(List<int> ids) { this.ids = ids; }
        public void Reset() { pos = 0; }
        public bool IsEnd() { return pos >= ids.Count; }
        public void Next() { pos++; }
        public int Get() { return ids[pos]; }
    }

    public class IRbctDotSymbolStyleIterator
    {
        private readonly DataBag style;
        internal IRbctDotSymbolStyleIterator(DataBag style) { this.style = style; }
        public IRbctDotData GetDefaultData() { return new IRbctDotData(style); }
    }

    public class IRbctDotDbEditService
    {
        internal readonly DetailingHost Host;
        internal IRbctDotDbEditService(DetailingHost host) { Host = host; }

        public IRbctDotDbEditor CreateEditor(eRBCT_OBJ type, eRBCT_EDITOR editorType)
        {
            return new IRbctDotDbEditor(Host.Database, type.ToString(), type.ToString());
        }

        public Reinforcement.IRbcrDotDbEditor CreateReinforcementEditor(Reinforcement.eRBCR_OBJ type, Reinforcement.eRBCR_EDITOR editorType)
        {
            return new Reinforcement.IRbcrDotDbEditor(Host.Database, type.ToString());
        }

        public Steel.IRbCSDotDbEditor CreateSteelEditor(Steel.eRBCS_OBJ type, Steel.eRBCS_EDITOR editorType)
        {
            return new Steel.IRbCSDotDbEditor(Host, type);
        }

        public IRbctDotSymbolStyleIterator CreateSymbolStyleIterator(string style)
        {
            return new IRbctDotSymbolStyleIterator(Host.Database.Settings.Attribute("SYMBOLSTYLE:" + style).Get<DataBag>("DATA") ?? NewStyle(style));
        }

        private DataBag NewStyle(string style)
        {
            DataBag d = new DataBag(style);
            Host.Database.Settings.Attribute("SYMBOLSTYLE:" + style).Set("DATA", d);
            return d;
        }

        public string GetLayerName(eRBCT_RCADLAYER layer) { return layer.ToString(); }
    }

    public class IRbctDotUtilService
    {
        private readonly DetailingHost host;
        internal IRbctDotUtilService(DetailingHost host) { this.host = host; }
        public bool BeginSolradexEditMode() { return true; }
        public bool FinishSolradexEditMode() { return true; }
        public string GetObjectHandle(int id) { DrawingEntity e = host.Database.Get(id); return e == null ? string.Empty : e.Handle; }
        public int GetObjectIdFromHandle(string handle) { DrawingEntity e = host.Database.GetByHandle(handle); return e == null ? 0 : e.Id; }
    }

    public class IRbctDotUnitUtil
    {
        private readonly DetailingHost host;
        internal IRbctDotUnitUtil(DetailingHost host) { this.host = host; }

        public bool IsImperialUnitModeOn() { return host.Database.WorkUnit == "in" || host.Database.WorkUnit == "ft"; }

        public bool Numeric2String(double value, ref string text, eRBCT_UNITS_TYPE type, int precision = -1)
        {
            text = precision < 0 ? value.ToString(CultureInfo.InvariantCulture) : value.ToString("F" + precision, CultureInfo.InvariantCulture);
            return true;
        }

        public bool String2Numeric(string text, ref double value, eRBCT_UNITS_TYPE type)
        {
            return double.TryParse((text ?? string.Empty).Trim().Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out value);
        }
    }

    public class IRbctDotAppSet
    {
        private readonly DetailingHost host;
        internal IRbctDotAppSet(DetailingHost host) { this.host = host; }
        public string GetAppPath(string name, int index) { return host.Database.DataPath; }
        public string GetPathDataUser(int index) { return host.Database.DataPath; }
    }

    public class IRbctDotPreferencesData
    {
        private readonly DataBag prefs;
        internal IRbctDotPreferencesData(DataBag prefs) { this.prefs = prefs; }
        public int GetLongValue(string section, string name) { return prefs.Attribute(section).Get<int>(name); }
    }

    public class IRbctDotDrawingContextMngr
    {
        /// <summary>
        /// Always 1.0 in this stub, whatever the viewport, while the application reports the scale
        /// of the working viewport.
        /// </summary>
        public double GetWorkingViewportScale() { return 1.0; }
    }

    public class IRbctDotSynchronizationMngr
    {
        public void SetRcadForegroundWindow() { }
        public void SetRcadActiveWindow() { }
        public void SetRcadFocus() { }
        public void BeginWaitCursor() { }
        public void EndWaitCursor() { }
    }

    /// <summary>A reinforcement object of the drawing, seen as a CAD entity.</summary>
    public class IRbctDotRbcrRcadEntity : IRbctDotAcadEntity
    {
        internal IRbctDotRbcrRcadEntity(IRbctDotAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    /// <summary>The detailing application: the services of its modules.</summary>
    public class IRbctDotRcad
    {
        internal readonly DetailingHost Host;
        internal IRbctDotRcad(DetailingHost host) { Host = host; }

        public bool IsCurDbRbcr() { return Host.DrawingModule == "RBCR"; }
        public bool IsCurDbRbcx() { return Host.DrawingModule == "RBCX"; }

        public IRbctDotAppSet GetAppSet(eRBCT_APPLICATION app) { return new IRbctDotAppSet(Host); }
        public IRbctDotDbEditService GetDbEditService() { return new IRbctDotDbEditService(Host); }
        public IRbctDotDrawingContextMngr GetDrawingContextMngr() { return new IRbctDotDrawingContextMngr(); }
        public IRbctDotPreferencesData GetPreferencesData(eRBCT_APPLICATION app) { return new IRbctDotPreferencesData(Host.Database.Settings); }
        public IRbctDotUtilService GetSolradexUtilService() { return new IRbctDotUtilService(Host); }
        public IRbctDotUnitUtil GetUnitUtil(eRBCT_APPLICATION app) { return new IRbctDotUnitUtil(Host); }
        public IRbctDotSynchronizationMngr GetSynchronizationMngr() { return new IRbctDotSynchronizationMngr(); }
        public void RunArexCmd() { Host.Database.Log.Add("AREX"); }
        public void SendCommandToExecute(string command) { Host.Database.Log.Add(command); }

        public Formwork.IRbcxDotService GetFormworkService() { return new Formwork.IRbcxDotService(Host); }
        public Formwork.IRbcxDotDbEditService GetFormworkDbEditService() { return new Formwork.IRbcxDotDbEditService(Host); }

        public Reinforcement.IRbcrDotDbEditService GetReinforcementDbEditService() { return new Reinforcement.IRbcrDotDbEditService(Host); }
        public Reinforcement.IRbcrDotElEditService GetReinforcementElEditService() { return new Reinforcement.IRbcrDotElEditService(Host); }
        public Reinforcement.IRbcrDotJobSettings GetReinforcementJobSettings() { return new Reinforcement.IRbcrDotJobSettings(Host.Database.Settings); }

        public Steel.IRbCSDotConnectionCopyHolder GetSteelConnectionCopyHolder() { return Host.Database.CopyHolder; }
        public Steel.IRbCSDotDbEditService GetSteelDbEditService() { return new Steel.IRbCSDotDbEditService(Host); }
        public Steel.IRbCSDotMaterialDictionary GetSteelMaterialDictionary() { return new Steel.IRbCSDotMaterialDictionary(Host.Database); }
        public Steel.IRbCSDotProfileCSStorage GetSteelProfileCSStorage() { return new Steel.IRbCSDotProfileCSStorage(Host.Database); }
        public Steel.IRbcsDotService GetSteelService() { return new Steel.IRbcsDotService(Host); }
        public Steel.IRbcsDotTools GetSteelTools() { return new Steel.IRbcsDotTools(Host); }
    }
}
