// Stand-in for the COM server library of the detailing host (RBCTCOMSERVERLib: the application objects
// RbctRcad/RbctAutoCAD, documents, entities, groups, selection sets, object editors and data of the steel and
// reinforcement modules, element editors, iterators, units and paths). The COM interfaces are plain classes
// here (but the steel object editor, a COM object: SteelObjectEditor.cs); COM booleans are ints (1 = true), as the
// callers compare them.
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.SOLRADEX.StandIn;

namespace RBCTCOMSERVERLib
{
    /// <summary>The detailing application (COM).</summary>
    public class IRbctRcad
    {
        internal readonly DetailingHost Host;
        internal IRbctRcad(DetailingHost host) { Host = host; }
        internal DrawingDatabase Db { get { return Host.Database; } }

        public int IsCurDbRbcr() { return Host.DrawingModule == "RBCR" ? 1 : 0; }
        public int IsCurDbRbcs() { return Host.DrawingModule == "RBCS" ? 1 : 0; }
        public int IsCurDbRbcx() { return Host.DrawingModule == "RBCX" ? 1 : 0; }

        public IRbctAppSet GetAppSet(ERbctAppplication app) { return new IRbctAppSet(Db); }
        public IRbctDbEditService GetDbEditService() { return new IRbctDbEditService(Host); }
        public IRbcrDbEditService GetReinforcementDbEditService() { return new IRbcrDbEditService(Host); }
        public IRbcrElEditService GetReinforcementElEditService() { return new IRbcrElEditService(Db); }
        public IRbcrJobSettings GetReinforcementJobSettings() { return new IRbcrJobSettings(Db.Settings); }
        public IRbctService GetRbctService() { return new IRbctService(Db); }
        /// <summary>The 3D reinforcement model manager of the analysis data library: none in this stand-in.</summary>
        public object GetRO3dMngr() { return Db.Settings.Attribute("RO3D").Get("MANAGER"); }
        public IRbCTFamilyManager GetSteelFamilyManager() { return new IRbCTFamilyManager(Db); }
        public IRbCSMaterialDictionary GetSteelMaterialDictionary() { return new IRbCSMaterialDictionary(Db); }
        public IRbCSProfileCSStorage GetSteelProfileCSStorage() { return new IRbCSProfileCSStorage(Db); }
        public object GetSteelTools() { return new IRbCSTools(Db); }
        public IRbctUnitUtil GetUnitUtil(ERbctAppplication app) { return new IRbctUnitUtil(Db); }
        public IRbctDrawContextMngr GetDrawingContextMngr() { return new IRbctDrawContextMngr(); }
        public IRbctPreferencesData GetPreferencesData(ERbctAppplication app) { return new IRbctPreferencesData(Db.Settings); }
        public IRbctSynchronizationMngr GetSynchronizationMngr() { return new IRbctSynchronizationMngr(); }
    }

    /// <summary>The COM class of the detailing application object.</summary>
    public class RbctRcad : IRbctRcad
    {
        internal RbctRcad(DetailingHost host) : base(host) { }

        public new IRbCSTools GetSteelTools() { return (IRbCSTools)base.GetSteelTools(); }
    }

    /// <summary>The CAD application (COM).</summary>
    public class IRbctAutoCAD
    {
        internal readonly DetailingHost Host;
        private readonly IRbctAcadDocument document;
        internal IRbctAutoCAD(DetailingHost host) { Host = host; document = new IRbctAcadDocument(host, this); }

        public IRbctAcadDocument ActiveDocument { get { return document; } }
        public IRbctAcadDocuments Documents { get { return new IRbctAcadDocuments(this); } }
    }

    /// <summary>The COM class of the CAD application object.</summary>
    public class RbctAutoCAD : IRbctAutoCAD
    {
        internal RbctAutoCAD(DetailingHost host) : base(host) { }
    }

    public class IRbctAcadDocuments
    {
        private readonly IRbctAutoCAD app;
        internal IRbctAcadDocuments(IRbctAutoCAD app) { this.app = app; }
        /// <summary>
        /// This stub knows a single document. Count is fixed at 1 and the indexer below ignores its
        /// index and always gives the active document. The real collection counts and indexes every
        /// open document.
        /// </summary>
        public int Count { get { return 1; } }
        /// <summary>Documents from 1 to Count.</summary>
        public IRbctAcadDocument this[object index] { get { return app.ActiveDocument; } }
        /// <summary>
        /// Open reads no file here. It only records the path as the document's name and returns the
        /// same single document. The real call opens the drawing file as a document of its own.
        /// </summary>
        public IRbctAcadDocument Open(string path, object readOnly, object password)
        {
            app.Host.Database.FullName = path;
            return app.ActiveDocument;
        }
    }

    public class IRbctAcadPreferences
    {
        public IRbctAcadPreferencesSelection Selection { get; private set; }
        internal IRbctAcadPreferences() { Selection = new IRbctAcadPreferencesSelection(); }
    }

    public class IRbctAcadPreferencesSelection
    {
        public bool PickGroup { get; set; }
    }

    public class IRbctAcadApplication
    {
        /// <summary>
        /// Both zoom calls do nothing in this stub, while the real application changes the view to
        /// the given window or to the drawing's extents.
        /// </summary>
        public void ZoomWindow(object lowerLeft, object upperRight) { }
        public void ZoomExtents() { }

        private static readonly IRbctAcadPreferences preferences = new IRbctAcadPreferences();
        public IRbctAcadPreferences Preferences { get { return preferences; } }
    }

    public class IRbctAcadDocument
    {
        internal readonly DetailingHost Host;
        private readonly IRbctAutoCAD app;
        internal IRbctAcadDocument(DetailingHost host, IRbctAutoCAD app) { Host = host; this.app = app; }
        internal DrawingDatabase Db { get { return Host.Database; } }

        public object FullName { get { return Db.FullName; } }
        /// <summary>
        /// Activate does nothing here. The real call makes this document the active one.
        /// </summary>
        public void Activate() { }
        public IRbctAcadApplication Application { get { return new IRbctAcadApplication(); } }
        /// <summary>
        /// A name with no stored value gives 0.0 in this stub, while the real call raises an error
        /// for a name that is not a system variable.
        /// </summary>
        public object GetVariable(string name) { object v; return Db.Variables.TryGetValue(name, out v) ? v : 0.0; }
        /// <summary>
        /// The command is only appended to the database log and never runs, unlike the real call,
        /// which sends it to the command line to be executed.
        /// </summary>
        public void SendCommand(string command) { Db.Log.Add(command); }
        public IRbctAcadModelSpace ModelSpace { get { return new IRbctAcadModelSpace(this); } }
        public IRbctAcadGroups Groups { get { return new IRbctAcadGroups(this); } }
        public IRbctAcadLineTypes LineTypes { get { return new IRbctAcadLineTypes(Db); } }
        public IRbctAcadSelectionSets SelectionSets { get { return new IRbctAcadSelectionSets(this); } }

        public IRbctAcadEntity ObjectIdToObject(int id)
        {
            DrawingEntity e = Db.Get(id);
            return e == null ? null : IRbctAcadObject.Wrap(this, e);
        }

        public IRbctAcadEntity HandleToObject(string handle)
        {
            DrawingEntity e = Db.GetByHandle(handle);
            if (e == null) throw new System.Runtime.InteropServices.COMException("Unknown handle " + handle);
            return IRbctAcadObject.Wrap(this, e);
        }
    }

    public class IRbctAcadObject
    {
        internal readonly IRbctAcadDocument Doc;
        internal readonly DrawingEntity Entity;
        internal IRbctAcadObject(IRbctAcadDocument doc, DrawingEntity e) { Doc = doc; Entity = e; }

        internal static IRbctAcadEntity Wrap(IRbctAcadDocument doc, DrawingEntity e)
        {
            if (e.ObjectName == "AcDbCircle") return new IRbctAcadCircle(doc, e);
            if (e.ObjectName == "AcDbGroup") return new IRbctAcadGroup(doc, e);
            // reinforcement objects: the host's Rbcr classes, and the objects its reinforcement editors make (eRbcrObj...)
            if (e.ObjectName.StartsWith("Rbcr", StringComparison.Ordinal) || e.ObjectName.StartsWith("eRbcr", StringComparison.Ordinal)) return new IRbctRbcrRcadEntity(doc, e);
            return new IRbctAcadEntity(doc, e);
        }

        public int ObjectID { get { return Entity.Id; } }
        public string ObjectName { get { return Entity.ObjectName; } }
        public string Handle { get { return Entity.Handle; } }
        public void Delete() { Doc.Db.Remove(Entity.Id); }
    }

    public class IRbctAcadEntity : IRbctAcadObject
    {
        internal IRbctAcadEntity(IRbctAcadDocument doc, DrawingEntity e) : base(doc, e) { }

        public ERbctAcadColor Color { get { return (ERbctAcadColor)Entity.Color; } set { Entity.Color = (int)value; } }
        public string Layer { get { return Entity.Layer; } set { Entity.Layer = value; } }
        public string Linetype { get { return Entity.Linetype; } set { Entity.Linetype = value; } }
        public double LinetypeScale { get { return Entity.LinetypeScale; } set { Entity.LinetypeScale = value; } }
        /// <summary>
        /// Update does nothing here. The real call redraws the entity after changes, and this stub
        /// applies changes to the entity at once.
        /// </summary>
        public void Update() { }
        public void Move(object from, object to) { Entity.Move((double[])from, (double[])to); }
        public void Rotate(object center, double angle) { Entity.Rotate((double[])center, angle); }

        public void GetBoundingBox(out object min, out object max)
        {
            double[] a, b;
            DrawingEntity e = Entity;
            // a description that its manager puts on the object it describes (ID) has no place of its own: it lies at that object
            foreach (string k in e.HasPlaces ? new string[0] : e.Data.AttributeKeys)
                if (e.Data.Attribute(k).Get("ID") != null && Doc.Db.Get(Convert.ToInt32(e.Data.Attribute(k).Get("ID"), CultureInfo.InvariantCulture)) != null)
                    e = Doc.Db.Get(Convert.ToInt32(e.Data.Attribute(k).Get("ID"), CultureInfo.InvariantCulture));
            e.GetBoundingBox(out a, out b);
            min = a; max = b;
        }
    }

    /// <summary>A reinforcement object of the drawing, seen as a CAD entity.</summary>
    public partial class IRbctRbcrRcadEntity : IRbctAcadEntity
    {
        internal IRbctRbcrRcadEntity(IRbctAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public class IRbctAcadCircle : IRbctAcadEntity
    {
        internal IRbctAcadCircle(IRbctAcadDocument doc, DrawingEntity e) : base(doc, e) { }
    }

    public partial class IRbctAcadModelSpace
    {
        private readonly IRbctAcadDocument doc;
        internal IRbctAcadModelSpace(IRbctAcadDocument doc) { this.doc = doc; }

        public IRbctAcadCircle AddCircle(object center, double radius)
        {
            DrawingEntity e = doc.Db.Add("AcDbCircle", "AcDbCircle");
            double[] c = new double[3];
            double[] a = center as double[];
            if (a != null) Array.Copy(a, c, Math.Min(3, a.Length));
            e.Points.Add(c);
            e.Values["Radius"] = radius;
            return new IRbctAcadCircle(doc, e);
        }
    }

    public class IRbctAcadGroup : IRbctAcadEntity
    {
        internal IRbctAcadGroup(IRbctAcadDocument doc, DrawingEntity e) : base(doc, e) { }

        public int Count { get { return Entity.Members.Count; } }

        /// <summary>Members from 1 to Count.</summary>
        public IRbctAcadEntity this[object index]
        {
            get
            {
                DrawingEntity e = Doc.Db.Get(Entity.Members[Convert.ToInt32(index, CultureInfo.InvariantCulture) - 1]);
                return e == null ? null : IRbctAcadObject.Wrap(Doc, e);
            }
        }

        public void AppendItems(object items)
        {
            foreach (object o in (Array)items)
            {
                IRbctAcadObject a = o as IRbctAcadObject;
                if (a != null && !Entity.Members.Contains(a.ObjectID)) Entity.Members.Add(a.ObjectID);
            }
        }

        public void RemoveItems(object items)
        {
            foreach (object o in (Array)items)
            {
                IRbctAcadObject a = o as IRbctAcadObject;
                if (a != null) Entity.Members.Remove(a.ObjectID);
            }
        }

        /// <summary>
        /// Empty here, as for entities: the real call regenerates the group on screen.
        /// </summary>
        public void Update() { }
    }

    public class IRbctAcadGroups
    {
        private readonly IRbctAcadDocument doc;
        internal IRbctAcadGroups(IRbctAcadDocument doc) { this.doc = doc; }

        public IRbctAcadGroup this[object index]
        {
            get
            {
                List<DrawingEntity> l = doc.Db.OfKind("GROUP");
                DrawingEntity e = index is string
                    ? l.Find(g => string.Equals(g.Text, (string)index, StringComparison.OrdinalIgnoreCase))
                    : l[Convert.ToInt32(index, CultureInfo.InvariantCulture)];
                if (e == null) throw new System.Runtime.InteropServices.COMException("No group " + index);
                return new IRbctAcadGroup(doc, e);
            }
        }

        public IRbctAcadGroup Add(string name)
        {
            DrawingEntity e = doc.Db.Add("GROUP", "AcDbGroup");
            e.Text = name;
            return new IRbctAcadGroup(doc, e);
        }
    }

    public class IRbctAcadLineType
    {
        public string name { get; internal set; }
    }

    public class IRbctAcadLineTypes
    {
        private readonly DrawingDatabase db;
        internal IRbctAcadLineTypes(DrawingDatabase db) { this.db = db; }
        public int Count { get { return db.LineTypes.Count; } }
        public IRbctAcadLineType this[int index] { get { return new IRbctAcadLineType { name = db.LineTypes[index] }; } }
        /// <summary>
        /// The file argument is ignored and only the name is added to the list. The real call reads
        /// the linetype's definition from that file.
        /// </summary>
        public void Load(string name, string file) { if (!db.LineTypes.Contains(name)) db.LineTypes.Add(name); }
    }

    public class IRbctAcadSelectionSet
    {
        private readonly IRbctAcadDocument doc;
        private readonly List<int> ids = new List<int>();
        internal IRbctAcadSelectionSet(IRbctAcadDocument doc) { this.doc = doc; }

        public int Count { get { return ids.Count; } }

        /// <summary>Entities from 1 to Count.</summary>
        public IRbctAcadEntity this[object index]
        {
            get
            {
                DrawingEntity e = doc.Db.Get(ids[Convert.ToInt32(index, CultureInfo.InvariantCulture) - 1]);
                return e == null ? null : IRbctAcadObject.Wrap(doc, e);
            }
        }

        /// <summary>
        /// Mode, points and filters are all ignored, and every entity of the drawing is added to
        /// the set. The real call does this only for the select-all mode; other modes select by the
        /// given points and filter. Ids already in the set are not added again.
        /// </summary>
        public void Select(ERbctAcSelect mode, object p1 = null, object p2 = null, object filterType = null, object filterData = null)
        {
            foreach (DrawingEntity e in doc.Db.Entities) if (!ids.Contains(e.Id)) ids.Add(e.Id);
        }

        public void Delete() { ids.Clear(); }
    }

    public class IRbctAcadSelectionSets
    {
        private readonly IRbctAcadDocument doc;
        internal IRbctAcadSelectionSets(IRbctAcadDocument doc) { this.doc = doc; }
        /// <summary>
        /// The name is ignored and each call gives a new, empty set. The real collection keeps sets
        /// by name and rejects a name that is already in use.
        /// </summary>
        public IRbctAcadSelectionSet Add(string name) { return new IRbctAcadSelectionSet(doc); }
    }

    /// <summary>An object's data (COM): attributes by name.</summary>
    public class IRbctData
    {
        internal readonly DataBag Bag;
        internal IRbctData(DataBag bag) { Bag = bag; }
        public IRbctAttribute GetAttribute(string attribute, int index = -1) { return new IRbctAttribute(Bag.Attribute(attribute, index)); }
        public int GetAttributeNumber(string attribute) { return Bag.Count(attribute); }
        public int SetAttributeNumber(string attribute, int number) { return Bag.SetCount(attribute, number) ? 1 : 0; }
    }

    public class IRbctAttribute
    {
        internal readonly ValueBag Values;
        internal IRbctAttribute(ValueBag values) { Values = values; }

        public double GetDoubleValue(string parameter, int index = -1) { return Values.Get<double>(parameter, index); }
        public int GetLongValue(string parameter, int index = -1) { return Values.Get<int>(parameter, index); }
        public string GetStringValue(string parameter, int index = -1) { return Values.Get<string>(parameter, index) ?? string.Empty; }
        public int GetObjectIdValue(string parameter, int index = -1) { return Values.Get<int>(parameter, index); }
        /// <summary>A point as double[3] (a matrix set by SetMatrix3dValue as it was set, double[4,4]).</summary>
        public object GetPoint3dValue(string parameter, int index = -1) { return Values.Get(parameter, index) as Array ?? new double[3]; }
        public int GetParamNum(string parameter) { return Values.Count(parameter); }
        public IRbctData GetDataPointerValue(string parameter, int index = -1)
        {
            DataBag d = Values.Get<DataBag>(parameter, index);
            if (d == null) Values.Set(parameter, d = new DataBag(parameter), index);
            return new IRbctData(d);
        }

        public int SetDoubleValue(string parameter, double value, int index = -1) { return Values.Set(parameter, value, index) ? 1 : 0; }
        public int SetLongValue(string parameter, int value, int index = -1) { return Values.Set(parameter, value, index) ? 1 : 0; }
        public int SetStringValue(string parameter, string value, int index = -1) { return Values.Set(parameter, value, index) ? 1 : 0; }
        public int SetObjectIdValue(string parameter, int value, int index = -1) { return Values.Set(parameter, value, index) ? 1 : 0; }
        public int SetPoint3dValue(string parameter, object value, int index = -1) { return Values.Set(parameter, ((double[])value).Clone(), index) ? 1 : 0; }
        public int SetMatrix3dValue(string parameter, object value, int index = -1) { return Values.Set(parameter, ((double[,])value).Clone(), index) ? 1 : 0; }
        public int SetParamNum(string parameter, int number) { return Values.SetCount(parameter, number) ? 1 : 0; }
    }

    public class IRbCSAttribute : IRbctAttribute
    {
        internal IRbCSAttribute(ValueBag values) : base(values) { }
    }

    public class IRbcrAttribute : IRbctAttribute
    {
        internal IRbcrAttribute(ValueBag values) : base(values) { }
    }

    public class IRbCSData : IRbctData
    {
        internal IRbCSData(DataBag bag) : base(bag) { }
        public new IRbCSAttribute GetAttribute(string attribute, int index = -1) { return new IRbCSAttribute(Bag.Attribute(attribute, index)); }
    }

    public class IRbcrData : IRbctData
    {
        internal IRbcrData(DataBag bag) : base(bag) { }
        public new IRbcrAttribute GetAttribute(string attribute, int index = -1) { return new IRbcrAttribute(Bag.Attribute(attribute, index)); }
    }

    /// <summary>
    /// Opens (SetId) or starts (Create) a steel object; Accept keeps it and gives its id. A COM interface:
    /// the server hands out COM objects (RbCSDbEditor in SteelObjectEditor.cs), which the callers release.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("0d56364f-8748-4142-ac15-fc5c3a698d82")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbCSDbEditor
    {
        void SetId(int id);
        void Create();
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        IRbCSData GetData();
        int Accept();
        void Erase();
        void Close();
    }

    /// <summary>
    /// Opens (SetId + Open) or creates a reinforcement object. A COM interface: the server hands out COM
    /// objects (RbcrDbEditor, through ComObjects.cs), which the callers release.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("8dec8bb8-d03f-4153-a157-5135cb413dee")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbcrDbEditor
    {
        void SetId(int id);
        int Open(int mode);
        int Open(ERbcrDbOpenMode mode);
        int Create();
        int Erase();
        void Close();
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] IRbcrData GetData();
    }

    internal class RbcrDbEditor : IRbcrDbEditor
    {
        private readonly DrawingDatabase db;
        private readonly string kind;
        private DataBag data;
        private int id;
        internal RbcrDbEditor(DrawingDatabase db, string kind) { this.db = db; this.kind = kind; data = new DataBag(kind); }

        public void SetId(int id) { this.id = id; }
        public int Open(int mode) { DrawingEntity e = db.Get(id); if (e == null) return 0; data = e.Data; return 1; }
        public int Open(ERbcrDbOpenMode mode) { return Open((int)mode); }
        public int Create() { DrawingEntity e = db.Add(kind, kind, data); id = e.Id; return id; }
        public int Erase() { return db.Remove(id) ? 1 : 0; }
        public void Close() { }
        public IRbcrData GetData() { return new IRbcrData(data); }
    }

    /// <summary>A symbol style (COM interface: the server hands out COM objects, ComObjects.cs).</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("df544e2e-794f-48aa-ae86-53cf4626bd01")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbctSymbolStyleIterator
    {
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] IRbctData GetDefaultData();
    }

    internal class RbctSymbolStyleIterator : IRbctSymbolStyleIterator
    {
        private readonly DataBag style;
        internal RbctSymbolStyleIterator(DataBag style) { this.style = style; }
        public IRbctData GetDefaultData() { return new IRbctData(style); }
    }

    public class IRbctDbEditService
    {
        private readonly DetailingHost host;
        internal IRbctDbEditService(DetailingHost host) { this.host = host; }

        public IRbCSDbEditor CreateSteelEditor(eRbCSObjectType type, eRbCSEditorType editor) { return new RbCSDbEditor(host.Database, type).ToCom(); }
        public IRbcrDbEditor CreateReinforcementEditor(ERbcrObjectType type, ERbcrEditorType editor) { return ComObjects.Wrap<IRbcrDbEditor>(new RbcrDbEditor(host.Database, type.ToString())); }

        public IRbctSymbolStyleIterator CreateSymbolStyleIterator(string style)
        {
            ValueBag v = host.Database.Settings.Attribute("SYMBOLSTYLE:" + style);
            DataBag d = v.Get<DataBag>("DATA");
            if (d == null) v.Set("DATA", d = new DataBag(style));
            return ComObjects.Wrap<IRbctSymbolStyleIterator>(new RbctSymbolStyleIterator(d));
        }

        public string GetLayerName(ERbctRCADLayerType layer) { return layer.ToString(); }
    }

    /// <summary>The description styles of a family (COM interface: the server hands out COM objects, ComObjects.cs).</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("2f5dbbe7-b5cc-49fb-a6be-b5a0d61a3e64")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbcrDescriptionStyleIterator
    {
        void Reset();
        int IsEnd();
        void Next();
        string name { [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] get; }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] IRbctData GetData();
    }

    internal class RbcrDescriptionStyleIterator : IRbcrDescriptionStyleIterator
    {
        private readonly List<DrawingEntity> styles;
        private int pos;
        internal RbcrDescriptionStyleIterator(List<DrawingEntity> styles) { this.styles = styles; }
        public void Reset() { pos = 0; }
        public int IsEnd() { return pos >= styles.Count ? 1 : 0; }
        public void Next() { pos++; }
        public string name { get { return pos >= styles.Count ? string.Empty : styles[pos].Text; } }
        public IRbctData GetData() { return new IRbctData(pos >= styles.Count ? new DataBag() : styles[pos].Data); }
    }

    /// <summary>The bar shape database: the shape that new bars take.</summary>
    public class IRbcrBarShapeDbAccess
    {
        private readonly DrawingDatabase db;
        internal IRbcrBarShapeDbAccess(DrawingDatabase db) { this.db = db; }
        public int SetBarShape(int shape, int mode) { return db.Settings.Attribute("RBCR").Set("BAR_SHAPE", shape) ? 1 : 0; }
    }

    public class IRbcrDbEditService
    {
        private readonly DetailingHost host;
        internal IRbcrDbEditService(DetailingHost host) { this.host = host; }

        public IRbcrBarNormDbCtrl CreateBarNormDbCtrl() { return new IRbcrBarNormDbCtrl(host.Database.BarNorm); }
        public IRbcrBarShapeDbAccess CreateBarShapeDbAccess() { return new IRbcrBarShapeDbAccess(host.Database); }

        public IRbcrDescriptionStyleIterator CreateDescriptionStyleIterator(string family)
        {
            return ComObjects.Wrap<IRbcrDescriptionStyleIterator>(new RbcrDescriptionStyleIterator(host.Database.OfKind("DESCRIPTION_STYLE").FindAll(e => e.Data.Name == family)));
        }

        /// <summary>The bar shape database file, without its extension.</summary>
        public string GetBarShapeDbFileName() { return System.IO.Path.Combine(host.Database.DataPath, "BarShapes"); }
        public string GetDbPathAndFile(string database) { return System.IO.Path.Combine(host.Database.DataPath, database); }
    }

    /// <summary>
    /// Element editor: a concrete member with its reinforcement members. A COM interface: the server hands
    /// out COM objects (RbcrElEditor, through ComObjects.cs), which the callers release.
    /// </summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("a325f024-0284-4aa1-b7cd-9c81ec207c77")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbcrElEditor
    {
        void SetId(int id);
        int Open(int mode);
        int Create();
        void Close();
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] IRbcrData GetData();
        int AddMember(int member);
    }

    /// <summary>Group editor (COM interface, as IRbcrElEditor).</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("894c42f0-a504-4a6f-8f3f-81f7efecfad3")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbcrElGroupEditor
    {
        void SetId(int id);
        int Open(int mode);
        int Create();
        void Close();
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] IRbcrData GetData();
        int AddMember(int member);
    }

    internal class RbcrElEditor : IRbcrElEditor
    {
        private readonly DrawingDatabase db;
        private readonly string kind;
        private DataBag data;
        private int id;
        internal RbcrElEditor(DrawingDatabase db, string kind) { this.db = db; this.kind = kind; data = new DataBag(kind); }

        public void SetId(int id) { this.id = id; }
        public int Open(int mode) { DrawingEntity e = db.Get(id); if (e == null) return 0; data = e.Data; return 1; }
        public int Create() { DrawingEntity e = db.Add(kind, kind, data); id = e.Id; return id; }
        public void Close() { }
        public IRbcrData GetData() { return new IRbcrData(data); }

        public int AddMember(int member)
        {
            DrawingEntity e = db.Get(id);
            if (e == null) return 0;
            if (!e.Members.Contains(member)) e.Members.Add(member);
            return 1;
        }
    }

    internal class RbcrElGroupEditor : RbcrElEditor, IRbcrElGroupEditor
    {
        internal RbcrElGroupEditor(DrawingDatabase db) : base(db, "ELEMENT_GROUP") { }
    }

    /// <summary>Ids of the drawing's objects of a kind (COM interface: the server hands out COM objects, ComObjects.cs).</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("1815d82a-6b1f-4cd0-b02e-378dbe08cfde")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface IRbctIterator
    {
        void Reset();
        int IsEnd();
        void Next();
        int Get();
    }

    internal class RbctIterator : IRbctIterator
    {
        private readonly List<int> ids;
        private int pos;
        internal RbctIterator(List<int> ids) { this.ids = ids; }
        public void Reset() { pos = 0; }
        public int IsEnd() { return pos >= ids.Count ? 1 : 0; }
        public void Next() { pos++; }
        public int Get() { return ids[pos]; }
    }

    public class IRbcrElEditService
    {
        private readonly DrawingDatabase db;
        internal IRbcrElEditService(DrawingDatabase db) { this.db = db; }

        public IRbcrElEditor CreateElementEditor(ERbcrElEditorType type) { return ComObjects.Wrap<IRbcrElEditor>(new RbcrElEditor(db, "ELEMENT")); }
        public IRbcrElGroupEditor CreateGroupEditor(ERbcrElEditorType type) { return ComObjects.Wrap<IRbcrElGroupEditor>(new RbcrElGroupEditor(db)); }
        public IRbctIterator CreateElementIterator() { return ComObjects.Wrap<IRbctIterator>(new RbctIterator(db.OfKind("ELEMENT").ConvertAll(e => e.Id))); }

        public int GetActiveGroup()
        {
            List<DrawingEntity> g = db.OfKind("ELEMENT_GROUP");
            return g.Count == 0 ? 0 : g[g.Count - 1].Id;
        }
    }

    public class IRbcrJobSettings
    {
        private readonly DataBag settings;
        internal IRbcrJobSettings(DataBag settings) { this.settings = settings; }

        public IRbctData Units
        {
            get
            {
                ValueBag v = settings.Attribute("RBCR_JOB_UNITS");
                DataBag d = v.Get<DataBag>("DATA");
                if (d == null) v.Set("DATA", d = new DataBag("RBCR_JOB_UNITS"));
                return new IRbctData(d);
            }
        }

        public Autodesk.SOLRADEX.Reinforcement.RbcrJobMaterials Materials { get { return new Autodesk.SOLRADEX.Reinforcement.RbcrJobMaterials(settings.Attribute("RBCR_JOB_MATERIALS")); } }
        public Autodesk.SOLRADEX.Reinforcement.RbcrJobNorms Norms { get { return new Autodesk.SOLRADEX.Reinforcement.RbcrJobNorms(settings.Attribute("RBCR_JOB_NORMS")); } }
        public Autodesk.SOLRADEX.Reinforcement.RbcrJobBarStyle BarStyle { get { return new Autodesk.SOLRADEX.Reinforcement.RbcrJobBarStyle(settings.Attribute("RBCR_JOB_BARSTYLE")); } }
        public IRbcrJobOptions Options { get { return new IRbcrJobOptions(settings.Attribute("RBCR_JOB_OPTIONS")); } }
    }

    public class IRbcrJobOptions
    {
        private readonly ValueBag v;
        internal IRbcrJobOptions(ValueBag v) { this.v = v; }
        public int BarShapeCodeIdentfy { get { return v.Get<int>("BarShapeCodeIdentfy"); } set { v.Set("BarShapeCodeIdentfy", value); } }
    }

    public class IRbctAppSet
    {
        private readonly DrawingDatabase db;
        internal IRbctAppSet(DrawingDatabase db) { this.db = db; }
        public object GetAppPath(string name, int index) { return db.DataPath; }
        public string GetPathDataUser(int index) { return db.DataPath; }
    }

    public class IRbctPreferencesData
    {
        private readonly DataBag prefs;
        internal IRbctPreferencesData(DataBag prefs) { this.prefs = prefs; }
        public int GetLongValue(string section, string name) { return prefs.Attribute(section).Get<int>(name); }
    }

    public class IRbctDrawContextMngr
    {
        public double GetWorkingViewportScale() { return 1.0; }
    }

    public class IRbctSynchronizationMngr
    {
        public void SetRcadForegroundWindow() { }
        public void SetRcadActiveWindow() { }
        public void SetRcadFocus() { }
        public void BeginWaitCursor() { }
        public void EndWaitCursor() { }
    }

    public class IRbctUnitUtil
    {
        private readonly DrawingDatabase db;
        internal IRbctUnitUtil(DrawingDatabase db) { this.db = db; }

        public int IsImperialUnitModeOn() { return db.WorkUnit == "in" || db.WorkUnit == "ft" ? 1 : 0; }

        public int Numeric2String(double value, ref string text, ERbctUnitsType type, int precision = -1)
        {
            text = precision < 0 ? value.ToString(CultureInfo.InvariantCulture) : value.ToString("F" + precision, CultureInfo.InvariantCulture);
            return 1;
        }

        public int String2Numeric(string text, ref double value, ERbctUnitsType type)
        {
            return double.TryParse((text ?? string.Empty).Trim().Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? 1 : 0;
        }
    }

    /// <summary>Ids of model components whose drawings are to be made.</summary>
    public class IRbctComponentIdsArr
    {
        internal readonly List<string> Ids = new List<string>();
        public void Add(string id) { Ids.Add(id); }
    }

    /// <summary>The drawing generator: one DRAWING entity per generation, listing the components.</summary>
    public class IRbctDgService
    {
        private readonly DrawingDatabase db;
        internal IRbctDgService(DrawingDatabase db) { this.db = db; }
        public IRbctComponentIdsArr CreateRbctComponentIdsObject() { return new IRbctComponentIdsArr(); }

        public void GenerateReinfDrawings(IRbctComponentIdsArr ids)
        {
            DrawingEntity e = db.Add("DRAWING", "RbctDrawing");
            e.Text = string.Join(";", ids.Ids.ToArray());
        }
    }

    public class IRbctService
    {
        private readonly DrawingDatabase db;
        internal IRbctService(DrawingDatabase db) { this.db = db; }
        public IRbctDgService GetDgService() { return new IRbctDgService(db); }
    }

    public class IRbCSTools
    {
        private readonly DrawingDatabase db;
        internal IRbCSTools(DrawingDatabase db) { this.db = db; }

        public int getDOId(int id)
        {
            return db.Get(id) == null ? -1 : id; // as the .NET side's getDOId (Steel.cs)
        }

        public void printString(string text) { db.Log.Add(text); }
    }

    /// <summary>Families of steel parts: FAMILY entities (Text: name; Values: Category).</summary>
    public class IRbCTFamilyManager
    {
        private readonly DrawingDatabase db;
        internal IRbCTFamilyManager(DrawingDatabase db) { this.db = db; }

        private static readonly string[] Categories = { "Profile", "Plate", "UserObject" };

        public int GetCategoryByName(string name) { return Array.IndexOf(Categories, name); }

        private List<DrawingEntity> Of(int category)
        {
            string c = category >= 0 && category < Categories.Length ? Categories[category] : string.Empty;
            return db.OfKind("FAMILY").FindAll(f => f.Values.ContainsKey("Category") && (string)f.Values["Category"] == c);
        }

        public int GetFamilyCount(int category) { return Of(category).Count; }
        public int GetFamilyByIndex(int category, int index) { return Of(category)[index].Id; }
        public string GetFamilyName(int id) { DrawingEntity e = db.Get(id); return e == null ? string.Empty : e.Text; }
    }

    public class IRbCSMaterialDictionary
    {
        private readonly DrawingDatabase db;
        internal IRbCSMaterialDictionary(DrawingDatabase db) { this.db = db; }

        public int GetCount() { return db.Materials.Count; }
        public string GetMaterial(int index) { return db.Materials[index][1]; }
        public string GetMaterialDBName(int index) { return db.Materials[index][0]; }

        public string GetDefaultMaterial(eRbCSObjectType type)
        {
            foreach (string[] m in db.Materials) if (m.Length > 2 && m[2] == type.ToString()) return m[1];
            return db.Materials.Count > 0 ? db.Materials[0][1] : string.Empty;
        }

        public int AddMaterial(ref string database, ref string name)
        {
            db.Materials.Add(new[] { database, name, string.Empty });
            return db.Materials.Count;
        }
    }

    public class IRbCSProfileCSStorage
    {
        private readonly DrawingDatabase db;
        internal IRbCSProfileCSStorage(DrawingDatabase db) { this.db = db; }

        public int GetCount() { return db.Sections.Count; }
        public string GetSection(int index) { return db.Sections[index][1]; }
        public string GetSectionDBName(int index) { return db.Sections[index][0]; }

        /// <summary>
        /// Adds a section of a catalogue, named by its series and sizes ("HEA" and "200": "HEA 200");
        /// returns its 1-based index (0: not added).
        /// </summary>
        public int AddSection(ref string database, ref string name, ref string dimensions)
        {
            if (string.IsNullOrEmpty(name)) return 0;
            db.Sections.Add(new[] { database, string.IsNullOrEmpty(dimensions) ? name : name + " " + dimensions, "0" });
            return db.Sections.Count;
        }
    }
}
