// Stand-in for the analysis program's labels (RobotOM.RobotLabelServer, RobotLabel and the label data:
// sections, materials, supports, releases, offsets, cables, thicknesses). A label is a named data set of
// one type; objects refer to it by name.
using System;
using System.Collections.Generic;
using System.Linq;

namespace RobotOM
{
    public partial class RobotLabelServerClass
    {
        private readonly Dictionary<IRobotLabelType, SortedDictionary<string, RobotLabelClass>> stored =
            new Dictionary<IRobotLabelType, SortedDictionary<string, RobotLabelClass>>();

        /// <summary>The project's active section databases, whose sections a new section label of their name takes.</summary>
        internal RobotSectionDatabaseListClass Databases;

        internal IEnumerable<RobotLabelClass> AllLabels { get { return stored.Values.SelectMany(d => d.Values); } }

        private SortedDictionary<string, RobotLabelClass> OfType(IRobotLabelType type)
        {
            SortedDictionary<string, RobotLabelClass> d;
            if (!stored.TryGetValue(type, out d)) stored[type] = d = new SortedDictionary<string, RobotLabelClass>(StringComparer.OrdinalIgnoreCase);
            return d;
        }

        /// <summary>
        /// A label of the type and name, not stored until Store is called: a new one, or, when a label of the
        /// name is stored, a copy of it with its data (so that the data as defined in the project is read).
        /// </summary>
        public RobotLabel Create(IRobotLabelType type, string name)
        {
            RobotLabelClass stored;
            if (name != null && OfType(type).TryGetValue(name, out stored)) return stored.Copy();
            RobotBarSectionDataClass section = type == IRobotLabelType.I_LT_BAR_SECTION && Databases != null ? Databases.FindSection(name) : null;
            if (section != null) return new RobotLabelClass(type, name, section).Copy(); // a section of an active database: its data
            return new RobotLabelClass(type, name);
        }

        /// <summary>The stored label of the name, or null.</summary>
        public RobotLabel Get(IRobotLabelType type, string name)
        {
            RobotLabelClass label;
            return name != null && OfType(type).TryGetValue(name, out label) ? label : null;
        }

        public void Store(IRobotLabel label)
        {
            var l = (RobotLabelClass)label;
            OfType(l.Type)[l.Name] = l;
        }

        public void StoreWithName(IRobotLabel label, string name)
        {
            var l = (RobotLabelClass)label;
            l.Rename(name);
            Store(l);
        }

        /// <summary>True when a label of the type and name is stored in the structure.</summary>
        public bool IsAvailable(IRobotLabelType type, string name) { return name != null && OfType(type).ContainsKey(name); }

        public RobotNamesArray GetAvailableNames(IRobotLabelType type)
        {
            var names = new RobotNamesArrayClass();
            foreach (var n in OfType(type).Keys) names.Set(names.Count + 1, n);
            return names;
        }


        private readonly Dictionary<IRobotLabelType, string> defaults = new Dictionary<IRobotLabelType, string>();

        /// <summary>The name of the label that new objects of the type get, "" when none is set.</summary>
        public string GetDefault(IRobotLabelType type)
        {
            string name;
            return defaults.TryGetValue(type, out name) ? name : "";
        }

        public void SetDefault(IRobotLabelType type, string name) { defaults[type] = name ?? ""; }
    }

    public partial class RobotLabelClass
    {
        private readonly IRobotLabelType type;
        private string name;
        private readonly object data;

        internal RobotLabelClass(IRobotLabelType type, string name)
        {
            this.type = type;
            this.name = name;
            data = NewData(type);
        }

        internal RobotLabelClass(IRobotLabelType type, string name, object data)
        {
            this.type = type;
            this.name = name;
            this.data = data;
        }

        internal void Rename(string newName) { name = newName; }

        /// <summary>A copy with a copy of the data.</summary>
        internal RobotLabelClass Copy()
        {
            using (var stream = new System.IO.MemoryStream())
            {
                var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                formatter.Serialize(stream, data);
                stream.Position = 0;
                return new RobotLabelClass(type, name, formatter.Deserialize(stream));
            }
        }

        public IRobotLabelType Type { get { return type; } }
        public string Name { get { return name; } }
        public object Data { get { return data; } }

        private static object NewData(IRobotLabelType type)
        {
            switch (type)
            {
                case IRobotLabelType.I_LT_BAR_SECTION: return new RobotBarSectionDataClass();
                case IRobotLabelType.I_LT_MATERIAL: return new RobotMaterialDataClass();
                case IRobotLabelType.I_LT_SUPPORT: return new RobotNodeSupportDataClass();
                case IRobotLabelType.I_LT_BAR_RELEASE: return new RobotBarReleaseDataClass();
                case IRobotLabelType.I_LT_BAR_OFFSET: return new RobotBarOffsetDataClass();
                case IRobotLabelType.I_LT_BAR_CABLE: return new RobotBarCableDataClass();
                case IRobotLabelType.I_LT_PANEL_THICKNESS: return new RobotThicknessDataClass();
                case IRobotLabelType.I_LT_PANEL_CALC_MODEL: return new RobotPanelCalcModelDataClass();
                default: return new RobotLabelDataClass();
            }
        }
    }

    /// <summary>Values stored by their code, for the data that is read and written by GetValue/SetValue.</summary>
    [Serializable]
    public class RobotValueTable
    {
        private readonly Dictionary<int, double> values = new Dictionary<int, double>();

        public double this[int code]
        {
            get { double v; return values.TryGetValue(code, out v) ? v : 0.0; }
            set { values[code] = value; }
        }

        internal void CopyFrom(RobotValueTable other)
        {
            foreach (var pair in other.values) values[pair.Key] = pair.Value;
        }
    }

    public partial class RobotBarSectionDataClass
    {
        private readonly RobotValueTable values = new RobotValueTable();
        private readonly RobotBarSectionConcreteDataClass concrete = new RobotBarSectionConcreteDataClass();
        private readonly List<RobotBarSectionNonstdDataClass> nonstd = new List<RobotBarSectionNonstdDataClass>();
        private readonly List<string> aliases = new List<string>();
        private bool concreteUsed;

        /// <summary>A concrete section once its concrete values have been set.</summary>
        public bool IsConcrete { get { return concreteUsed || concrete.HasValues; } }
        public RobotBarSectionConcreteData Concrete { get { concreteUsed = true; return concrete; } }
        public int NonstdCount { get { return nonstd.Count; } }
        public int AliasCount { get { return aliases.Count; } }
        public string GetAlias(int index) { return aliases[index - 1]; }

        public double GetValue(IRobotBarSectionDataValue value) { return values[(int)value]; }
        public void SetValue(IRobotBarSectionDataValue value, double x) { values[(int)value] = x; }

        /// <summary>Adds the description of the section at a relative position along the bar (0..1), kept in order.</summary>
        public RobotBarSectionNonstdData CreateNonstd(double position)
        {
            var d = new RobotBarSectionNonstdDataClass { Position = position };
            nonstd.Add(d);
            nonstd.Sort((a, b) => a.Position.CompareTo(b.Position));
            return d;
        }

        public RobotBarSectionNonstdData GetNonstd(int index) { return nonstd[index - 1]; }

        /// <summary>The index of the description at the position, or 0.</summary>
        public int FindNonstd(double position)
        {
            int i = nonstd.FindIndex(d => Math.Abs(d.Position - position) < 1e-9);
            return i + 1;
        }

        public void CalcNonstdGeometry() { }

        /// <summary>Takes the data of the section of the name from the running program's active section databases (1); 0 when none holds it.</summary>
        public int LoadFromDBase(string name)
        {
            RobotApplicationClass running = RobotApplicationClass.Running;
            RobotBarSectionDataClass section = running == null ? null : ((RobotSectionDatabaseListClass)running.Project.Preferences.SectionsActive).FindSection(name);
            if (section == null) return 0;
            values.CopyFrom(section.values);
            Name = section.Name;
            ShapeType = section.ShapeType;
            Type = section.Type;
            return 1;
        }
    }

    public partial class RobotBarSectionNonstdDataClass
    {
        private readonly RobotValueTable values = new RobotValueTable();

        public double GetValue(IRobotBarSectionNonstdDataValue value) { return values[(int)value]; }
        public void SetValue(IRobotBarSectionNonstdDataValue value, double x) { values[(int)value] = x; }
    }

    public partial class RobotBarSectionConcreteDataClass
    {
        private readonly RobotValueTable values = new RobotValueTable();
        private readonly HashSet<double> tapered = new HashSet<double>();
        private bool hasValues;

        internal bool HasValues { get { return hasValues; } }

        public double GetValue(IRobotBarSectionConcreteDataValue value) { return values[(int)value]; }

        public void SetValue(IRobotBarSectionConcreteDataValue value, double x)
        {
            values[(int)value] = x;
            hasValues = true;
        }

        public bool GetTapered(double position) { return tapered.Contains(position); }
        public void SetTapered(double position) { tapered.Add(position); }
    }

    public partial class RobotMaterialDataClass
    {
        /// <summary>Takes the name from the material database; the stand-in's database is empty, so nothing loads (0).</summary>
        public int LoadFromDBase(string name) { return 0; }

        public void SaveToDBase() { }
    }

    public partial class RobotNodeSupportDataClass
    {
        public void SetFixed(IRobotNodeSupportFixingDirection direction, int value)
        {
            switch (direction)
            {
                case IRobotNodeSupportFixingDirection.I_NSFD_UX: UX = value; break;
                case IRobotNodeSupportFixingDirection.I_NSFD_UY: UY = value; break;
                case IRobotNodeSupportFixingDirection.I_NSFD_UZ: UZ = value; break;
                case IRobotNodeSupportFixingDirection.I_NSFD_RX: RX = value; break;
                case IRobotNodeSupportFixingDirection.I_NSFD_RY: RY = value; break;
                default: RZ = value; break;
            }
        }

        public int IsFixed(IRobotNodeSupportFixingDirection direction)
        {
            switch (direction)
            {
                case IRobotNodeSupportFixingDirection.I_NSFD_UX: return UX;
                case IRobotNodeSupportFixingDirection.I_NSFD_UY: return UY;
                case IRobotNodeSupportFixingDirection.I_NSFD_UZ: return UZ;
                case IRobotNodeSupportFixingDirection.I_NSFD_RX: return RX;
                case IRobotNodeSupportFixingDirection.I_NSFD_RY: return RY;
                default: return RZ;
            }
        }
    }

    public partial class RobotThicknessDataClass
    {
        private readonly RobotThicknessHomoDataClass homogeneous = new RobotThicknessHomoDataClass();
        private readonly RobotThicknessOrthoDataClass orthotropic = new RobotThicknessOrthoDataClass();

        /// <summary>The thickness of the kind that ThicknessType says.</summary>
        public object Data
        {
            get { return ThicknessType == IRobotThicknessType.I_TT_ORTHOTROPIC ? (object)orthotropic : homogeneous; }
        }
    }
}
