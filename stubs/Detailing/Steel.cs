// Stand-in for the steel module services of the detailing host (Autodesk.SOLRADEX.Steel, the "RbCS" .NET API:
// object editors and data of profiles, plates, bolts, welds and connections, materials, sections, families,
// tools). The host's interfaces are plain classes here, working on the stand-in drawing database.
using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.StandIn;

namespace Autodesk.SOLRADEX.Steel
{
    public class IRbCSDotData
    {
        internal readonly DataBag Bag;
        public IRbCSDotData(DataBag bag) { Bag = bag; }
        public string GetName() { return Bag.Name; }
        public IRbCSDotAttribute GetAttribute(object attribute, int index = -1) { return new IRbCSDotAttribute(Bag.Attribute(attribute, index)); }
        public int GetAttributeNumber(object attribute) { return Bag.Count(attribute); }
        public bool SetAttributeNumber(object attribute, int number) { return Bag.SetCount(attribute, number); }
    }

    public class IRbCSDotAttribute
    {
        internal readonly ValueBag Values;
        public IRbCSDotAttribute(ValueBag values) { Values = values; }

        public double GetDoubleValue(object parameter, int index = -1) { return Values.Get<double>(parameter, index); }
        public int GetLongValue(object parameter, int index = -1) { return Values.Get<int>(parameter, index); }
        public string GetStringValue(object parameter, int index = -1) { return Values.Get<string>(parameter, index) ?? string.Empty; }
        /// <summary>Index -1: the id written last (a single-valued parameter's value, such as a weld's parts, written anew on each update).</summary>
        public int GetObjectIdValue(object parameter, int index = -1) { return Values.Get<int>(parameter, index < 0 ? Values.Count(parameter) - 1 : index); }
        public RbctDotPoint3d GetPoint3dValue(object parameter, int index = -1) { return Values.Get<RbctDotPoint3d>(parameter, index) ?? new RbctDotPoint3d(); }
        public RbctDotPoint2d GetPoint2dValue(object parameter, int index = -1) { return Values.Get<RbctDotPoint2d>(parameter, index) ?? new RbctDotPoint2d(); }
        public RbctDotMatrix3d GetMatrix3dValue(object parameter, int index = -1) { return Values.Get<RbctDotMatrix3d>(parameter, index) ?? new RbctDotMatrix3d(); }
        public int GetParamNum(object parameter) { return Values.Count(parameter); }

        public bool SetDoubleValue(object parameter, double value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetLongValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetStringValue(object parameter, string value, int index = -1) { return Values.Set(parameter, value, index); }
        /// <summary>Index -1 adds the id at the end of the parameter's list (a connection's parts and connectors, a bolt's parts).</summary>
        public bool SetObjectIdValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index < 0 ? Values.Count(parameter) : index); }
        public bool SetPoint3dValue(object parameter, RbctDotPoint3d value, int index = -1) { return Values.Set(parameter, new RbctDotPoint3d(value), index); }
        public bool SetPoint2dValue(object parameter, RbctDotPoint2d value, int index = -1) { return Values.Set(parameter, new RbctDotPoint2d(value), index); }
        public bool SetMatrix3dValue(object parameter, RbctDotMatrix3d value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetParamNum(object parameter, int number) { return Values.SetCount(parameter, number); }
    }

    /// <summary>
    /// Opens a steel object (SetId) or starts a new one (Create); Accept keeps it and gives its id. Once
    /// disposed it opens, starts and reads nothing more.
    /// </summary>
    public class IRbCSDotDbEditor : IDisposable
    {
        private readonly DetailingHost host;
        private readonly eRBCS_OBJ type;
        private DrawingEntity entity;
        private bool disposed;

        internal IRbCSDotDbEditor(DetailingHost host, eRBCS_OBJ type) { this.host = host; this.type = type; }

        internal static string ObjectNameOf(eRBCS_OBJ type)
        {
            string n = type.ToString().ToUpperInvariant();
            if (n.Contains("PROF") || n.Contains("PRF")) return "RbCSMdlProfile";
            if (n.Contains("PLATE") || type == eRBCS_OBJ.RBCS_OBJ_PART) return "RbCSMdlPlate"; // RBCS_OBJ_PART: the plate editor
            if (n.Contains("CONNECTION") || n.Contains("ASSEMBLY")) return "RbCSMdlConnection";
            if (n.Contains("BOLT")) return "RbCSMdlBolt";
            if (n.Contains("WELD")) return "RbCSMdlWeld";
            return "RbCSMdl" + type;
        }

        private void CheckNotDisposed() { if (disposed) throw new ObjectDisposedException(nameof(IRbCSDotDbEditor)); }

        public void SetId(int id) { CheckNotDisposed(); entity = host.Database.Get(id); }

        public void Create()
        {
            CheckNotDisposed();
            entity = host.Database.Add(type.ToString(), ObjectNameOf(type));
            string name;
            entity.Data.Name = DataNames.TryGetValue(entity.ObjectName, out name) ? name : type.ToString();
            new IRbcsDotTools(host).loadDOFromRegistryDefaults(entity.Id); // a new object starts from the host's defaults
        }

        /// <summary>The name of a new object's data, by its class, as the steel module's readers know it.</summary>
        private static readonly Dictionary<string, string> DataNames = new Dictionary<string, string>
        {
            { "RbCSMdlProfile", "RBCS_PRF_OBJ" }, { "RbCSMdlPlate", "RBCS_PLT_OBJ" }, { "RbCSMdlBolt", "RBCS_BOLT_OBJ" },
            { "RbCSMdlWeld", "RBCS_WELD_OBJ" }, { "RbCSMdlConnection", "RBCS_CONNECTION_OBJ" },
        };

        public IRbCSDotData GetData()
        {
            CheckNotDisposed();
            if (entity == null) throw new InvalidOperationException("No steel object is open");
            return new IRbCSDotData(entity.Data);
        }

        public int Accept() { return entity == null ? 0 : entity.Id; }
        public bool Erase() { return entity != null && host.Database.Remove(entity.Id); }
        public void Close() { }
        public void Dispose() { disposed = true; }
    }

    /// <summary>The connection that the user asked to copy (0: none).</summary>
    public class IRbCSDotConnectionCopyHolder
    {
        public int OldConnection { get; set; }
    }

    /// <summary>Default objects (settings) stored in the drawing per connection type and name.</summary>
    public class IRbCSDotDefaultObjEditor
    {
        private readonly DetailingHost host;
        internal IRbCSDotDefaultObjEditor(DetailingHost host) { this.host = host; }

        private DrawingEntity Find(string owner, string name)
        {
            foreach (DrawingEntity e in host.Database.OfKind("DEFAULT_OBJECT"))
                if (e.Text == owner + "/" + name) return e;
            return null;
        }

        public bool IsDefaultObjDefined(string owner, string name) { return Find(owner, name) != null; }
        public int GetDefaultObjId(string owner, string name) { DrawingEntity e = Find(owner, name); return e == null ? 0 : e.Id; }

        public int CreateNewDefaultObject(string owner, string name, string objectName)
        {
            DrawingEntity e = host.Database.Add("DEFAULT_OBJECT", objectName);
            e.Text = owner + "/" + name;
            return e.Id;
        }
    }

    public class IRbCSDotDbEditService
    {
        private readonly DetailingHost host;
        internal IRbCSDotDbEditService(DetailingHost host) { this.host = host; }
        public IRbCSDotDefaultObjEditor CreateDefaultObjEditor() { return new IRbCSDotDefaultObjEditor(host); }
    }

    public class IRbCSDotMaterialDictionary
    {
        private readonly DrawingDatabase db;
        internal IRbCSDotMaterialDictionary(DrawingDatabase db) { this.db = db; }
        public int GetCount() { return db.Materials.Count; }
        public string GetMaterial(int index) { return db.Materials[index][1]; }
        public string GetDefaultMaterial(eRBCS_OBJ type)
        {
            foreach (string[] m in db.Materials) if (m.Length > 2 && m[2] == type.ToString()) return m[1];
            return db.Materials.Count > 0 ? db.Materials[0][1] : string.Empty;
        }
    }

    public class IRbCSDotProfileCSStorage
    {
        private readonly DrawingDatabase db;
        internal IRbCSDotProfileCSStorage(DrawingDatabase db) { this.db = db; }
        public int GetCount() { return db.Sections.Count; }
        public string GetSection(int index) { return db.Sections[index][1]; }
        public int GetSectionTypeID(int index) { int t; return int.TryParse(db.Sections[index][2], out t) ? t : 0; }
        public void LaunchDefinitionDialog() { }
    }

    /// <summary>A family of steel parts (a named set of settings for one kind of part).</summary>
    public class Family
    {
        public enum ePartType
        {
            PART_PROFILE,
            PART_PLATE,
            PART_USER_OBJ,
            ePART_TYPE_PROFILE,
            ePART_TYPE_PLATE,
            ePART_TYPE_FRAMING,
            ePART_TYPE_PARAMETRIC,
        }

        internal int Id { get; set; }
        public string Name { get; set; }
    }

    public class IRbcsDotFamilyManager
    {
        private readonly DetailingHost host;
        internal IRbcsDotFamilyManager(DetailingHost host) { this.host = host; }

        public List<Family> GetFamilies(Family.ePartType type)
        {
            List<Family> l = new List<Family>();
            foreach (DrawingEntity e in host.Database.OfKind("FAMILY"))
                if (e.Values.ContainsKey("PartType") && (string)e.Values["PartType"] == type.ToString())
                    l.Add(new Family { Id = e.Id, Name = e.Text });
            if (l.Count == 0) l.Add(new Family { Id = 0, Name = "Default" });
            return l;
        }

        public int GetDefaultFamily(Family.ePartType type) { return GetFamilies(type)[0].Id; }
        public void LaunchDefinitionDialog() { }
    }

    /// <summary>A user object (catalogue part) as the steel database describes it.</summary>
    public class DbUserObjData
    {
        public class ExtraParameter
        {
            public string Name { get; set; }
            public string Value { get; set; }
        }

        public class Locale
        {
            public int Lang { get; set; }
            public string Category { get; set; }
            public string Description { get; set; }
        }

        public DbUserObjData()
        {
            ExtraParameters = new List<ExtraParameter>();
            Locales = new List<Locale>();
            Category = string.Empty; Symbol3D = SymbolXY = SymbolXZ = SymbolYZ = string.Empty;
            ScaleX = ScaleY = ScaleZ = 1.0;
            IsMetric = true;
        }

        public string Category { get; set; }
        public double SizeX { get; set; }
        public double SizeY { get; set; }
        public double SizeZ { get; set; }
        public double ScaleX { get; set; }
        public double ScaleY { get; set; }
        public double ScaleZ { get; set; }
        public double BoltExt { get; set; }
        public double Mass { get; set; }
        public bool Symmetry { get; set; }
        public bool IsMetric { get; set; }
        public string Symbol3D { get; set; }
        public string SymbolXY { get; set; }
        public string SymbolXZ { get; set; }
        public string SymbolYZ { get; set; }
        public List<ExtraParameter> ExtraParameters { get; private set; }
        public List<Locale> Locales { get; private set; }
    }

    public class IRbcsDotDbUserObjectManager
    {
        private readonly DetailingHost host;
        internal IRbcsDotDbUserObjectManager(DetailingHost host) { this.host = host; }

        public DbUserObjData GetDbUserObjData(string database, string element)
        {
            foreach (DrawingEntity e in host.Database.OfKind("USER_OBJECT_CATALOGUE"))
                if (e.Text == database + "/" + element && e.Values.ContainsKey("Data")) return (DbUserObjData)e.Values["Data"];
            return new DbUserObjData();
        }
    }

    public class IRbcsDotService
    {
        private readonly DetailingHost host;
        internal IRbcsDotService(DetailingHost host) { this.host = host; }
        public IRbcsDotFamilyManager GetFamilyManager() { return new IRbcsDotFamilyManager(host); }
        public IRbcsDotDbUserObjectManager GetDbUserObjectManager() { return new IRbcsDotDbUserObjectManager(host); }
    }

    public class IRbcsDotTools
    {
        private readonly DetailingHost host;
        internal IRbcsDotTools(DetailingHost host) { this.host = host; }

        /// <summary>The data object of a drawing object (here one and the same: its id), or -1 when there is none.</summary>
        public int getDOId(int id)
        {
            return host.Database.Get(id) == null ? -1 : id;
        }

        /// <summary>The representing (model) object of a part: the part itself unless it names another.</summary>
        public int getRepresentorId(int id)
        {
            DrawingEntity e = host.Database.Get(id);
            if (e == null) return 0;
            return e.Values.ContainsKey("Representor") ? Convert.ToInt32(e.Values["Representor"]) : id;
        }

        public string getStructuralStandard() { return host.Database.Settings.Attribute("RBCS").Get<string>("STANDARD") ?? "EC3"; }
        public void printString(string text) { host.Database.Log.Add(text); }
        /// <summary>Sets the host's registry defaults for objects of its kind in the object's data.</summary>
        public bool loadDOFromRegistryDefaults(int id)
        {
            DrawingEntity e = host.Database.Get(id);
            DataBag defaults;
            if (e != null && host.RegistryDefaults.TryGetValue(e.Kind, out defaults))
                defaults.CopyInto(e.Data);
            return e != null;
        }
        public bool saveDOToRegistryDefaults(int id) { return host.Database.Get(id) != null; }
        public bool startBoltDialog(int boltId, double gripLength) { return host.Database.Get(boltId) != null; }
        public bool startBoltDialogMulti(int[] boltIds, double[] gripLengths) { return boltIds != null && boltIds.Length > 0; }
    }
}
