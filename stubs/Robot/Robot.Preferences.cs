// Stand-in for the analysis program's project preferences (RobotOM.RobotProjectPreferences: design codes,
// units, material and section databases, meshing), its calculation engine settings, views, axis grids,
// the extra parameters stored with the structure and the print variables.
using System;
using System.Collections.Generic;
using System.Linq;

namespace RobotOM
{
    public partial class RobotProjectPreferencesClass
    {
        private readonly Dictionary<IRobotCodeType, string> codes = new Dictionary<IRobotCodeType, string>();
        private readonly RobotUnitServerClass units = new RobotUnitServerClass();
        private readonly RobotMaterialDatabaseClass materials = new RobotMaterialDatabaseClass();
        private readonly RobotSectionDatabaseListClass sectionsActive = new RobotSectionDatabaseListClass();
        private readonly RobotMeshParamsClass mesh = new RobotMeshParamsClass();

        public RobotUnitServer Units { get { return units; } }
        public RobotMaterialDatabase Materials { get { return materials; } }
        public RobotSectionDatabaseList SectionsActive { get { return sectionsActive; } }
        public RobotSectionDatabaseList SectionsFound { get { return RobotSectionDatabaseListClass.Installed; } }
        public RobotMeshParams MeshParams { get { return mesh; } }

        public string GetActiveCode(IRobotCodeType type)
        {
            string code;
            if (codes.TryGetValue(type, out code)) return code;
            return DefaultCodes.TryGetValue(type, out code) ? code : "";
        }

        /// <summary>
        /// A running program always has an active code of each kind: where none is set, the steel joint
        /// kinds the modules read have Eurocode 3 (1993-1-8), number 523 of the joint modules' code list.
        /// </summary>
        private static readonly Dictionary<IRobotCodeType, string> DefaultCodes = new Dictionary<IRobotCodeType, string>
        {
            { IRobotCodeType.IRobotCodeConnectionSteelJoint, "EN 1993-1-8:2005" },
            { IRobotCodeType.I_CT_STEEL_JOINT, "EN 1993-1-8:2005" },
            { IRobotCodeType.I_CT_GENERAL_TYPE, "EN 1993-1-8:2005" },
            { IRobotCodeType.I_RCT_PLASTICAL, "EN 1993-1-8:2005" },
            { IRobotCodeType.I_CT_STEEL, "EN 1993-1:2005" },
        };
        private const int DefaultJointCodeNumber = 523;

        /// <summary>The position of the active code among the codes set so far (1-based), 0 when none is set
        /// and the kind has no default.</summary>
        public int GetActiveCodeNumber(IRobotCodeType type)
        {
            int number;
            if (codeNumbers.TryGetValue(type, out number)) return number;
            if (!codes.ContainsKey(type) && DefaultCodes.ContainsKey(type)) return DefaultJointCodeNumber;
            string code = GetActiveCode(type);
            if (code == "") return 0;
            var all = codes.Values.Distinct().OrderBy(c => c, StringComparer.Ordinal).ToList();
            return all.IndexOf(code) + 1;
        }

        public void SetActiveCode(IRobotCodeType type, string code) { codes[type] = code ?? ""; }

        private readonly Dictionary<IRobotCodeType, int> codeNumbers = new Dictionary<IRobotCodeType, int>();
        private readonly Dictionary<IRobotDatabaseType, string> databases = new Dictionary<IRobotDatabaseType, string>();

        /// <summary>Sets the active code by number; the number replaces the one GetActiveCodeNumber works out.</summary>
        public void SetActiveCodeNumber(IRobotCodeType type, int number) { codeNumbers[type] = number; }

        public string GetCurrentDatabase(IRobotDatabaseType type)
        {
            string name;
            return databases.TryGetValue(type, out name) ? name : "";
        }

        public void SetCurrentDatabase(IRobotDatabaseType type, string name) { databases[type] = name ?? ""; }
    }

    /// <summary>The unit of each kind of quantity, and its coefficient to the base unit.</summary>
    public partial class RobotUnitServerClass
    {
        private readonly Dictionary<IRobotUnitType, RobotUnitDataClass> units = new Dictionary<IRobotUnitType, RobotUnitDataClass>();
        private readonly Dictionary<IRobotUnitType, double> coefficients = new Dictionary<IRobotUnitType, double>();

        public RobotUnitData Get(IRobotUnitType type)
        {
            RobotUnitDataClass u;
            if (!units.TryGetValue(type, out u)) units[type] = u = new RobotUnitDataClass { Type = type, Name = "", Precision = 2 };
            return u;
        }

        public void Set(IRobotUnitType type, IRobotUnitData data)
        {
            var u = (RobotUnitDataClass)Get(type);
            u.Name = data.Name;
            u.Precision = data.Precision;
            u.E = data.E;
        }

        /// <summary>The factor from the unit set to the base unit (1 unless the host set another).</summary>
        public double GetCoeff(IRobotUnitType type)
        {
            double c;
            return coefficients.TryGetValue(type, out c) ? c : 1.0;
        }

        /// <summary>Sets the unit of a kind of quantity with its factor to the base unit (the host's model reader does).</summary>
        public void Define(IRobotUnitType type, string name, double coefficient)
        {
            ((RobotUnitDataClass)Get(type)).Name = name;
            coefficients[type] = coefficient;
        }

        public void Refresh() { }
    }

    public partial class RobotMaterialDatabaseClass
    {
        private readonly Dictionary<IRobotMaterialType, List<string>> names = new Dictionary<IRobotMaterialType, List<string>>();
        private readonly Dictionary<IRobotMaterialType, string> defaults = new Dictionary<IRobotMaterialType, string>();

        public string GetDefault(IRobotMaterialType type)
        {
            string name;
            return defaults.TryGetValue(type, out name) ? name : "";
        }

        public void SetDefault(IRobotMaterialType type, string name) { defaults[type] = name ?? ""; }

        /// <summary>Adds a material name to the database (the host's model reader does).</summary>
        public void Add(IRobotMaterialType type, string name)
        {
            List<string> list;
            if (!names.TryGetValue(type, out list)) names[type] = list = new List<string>();
            if (!list.Contains(name)) list.Add(name);
        }

        public string Name { get { return "materials"; } }

        public RobotNamesArray Get(IRobotMaterialType type)
        {
            var result = new RobotNamesArrayClass();
            IEnumerable<string> list = type == IRobotMaterialType.I_MT_ALL
                ? names.Values.SelectMany(l => l)
                : (names.ContainsKey(type) ? names[type] : Enumerable.Empty<string>());
            foreach (var n in list) result.Set(result.Count + 1, n);
            return result;
        }
    }

    /// <summary>Section databases by name, in the order they are searched.</summary>
    public partial class RobotSectionDatabaseListClass
    {
        private readonly List<RobotSectionDatabaseClass> databases = new List<RobotSectionDatabaseClass>();

        /// <summary>The databases installed with the program (SectionsFound), with their sections.</summary>
        internal static readonly RobotSectionDatabaseListClass Installed = new RobotSectionDatabaseListClass();

        public int Count { get { return databases.Count; } }

        /// <summary>Adds the database of the name (once), the installed one of the name where there is one, and returns its index.</summary>
        public int Add(string name)
        {
            int i = Find(name);
            if (i > 0) return i;
            int installed = this == Installed ? 0 : Installed.Find(name);
            databases.Add(installed > 0 ? Installed.databases[installed - 1] : new RobotSectionDatabaseClass { Name = name, Description = name, FullName = name });
            return databases.Count;
        }

        /// <summary>The section of the name in the first database of the list that holds it, or null.</summary>
        internal RobotBarSectionDataClass FindSection(string name)
        {
            RobotBarSectionDataClass section = null;
            foreach (RobotSectionDatabaseClass database in databases)
                if (name != null && database.Sections.TryGetValue(name, out section)) return section;
            return null;
        }

        /// <summary>Moves the database at one index to another.</summary>
        public void ChangeIndex(int from, int to)
        {
            var d = databases[from - 1];
            databases.RemoveAt(from - 1);
            databases.Insert(to - 1, d);
        }

        /// <summary>The index of the database of the name, 0 when it is not in the list.</summary>
        public int Find(string name) { return databases.FindIndex(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)) + 1; }

        public string Get(int index) { return databases[index - 1].Name; }
        public RobotSectionDatabase GetDatabase(int index) { return databases[index - 1]; }
        public void Remove(int index) { databases.RemoveAt(index - 1); }
    }

    public partial class RobotSectionDatabaseClass
    {
        public string Name { get; internal set; }
        public string Description { get; internal set; }
        public string FullName { get; internal set; }

        /// <summary>The database's sections by name.</summary>
        internal readonly Dictionary<string, RobotBarSectionDataClass> Sections = new Dictionary<string, RobotBarSectionDataClass>(StringComparer.OrdinalIgnoreCase);
    }

    /// <summary>Axis grids of the project, found by name.</summary>
    public partial class RobotStructuralAxisGridMngrClass
    {
        private readonly List<RobotStructuralAxisGridCartesianClass> grids = new List<RobotStructuralAxisGridCartesianClass>();

        public RobotStructuralAxisGridCartesian Create(IRobotStructuralAxisGridType type, string name)
        {
            var g = new RobotStructuralAxisGridCartesianClass { Name = name, Type = type };
            g.Manager = this;
            return g;
        }

        internal void Keep(RobotStructuralAxisGridCartesianClass grid)
        {
            if (!grids.Contains(grid)) grids.Add(grid);
        }

        public int Count { get { return grids.Count; } }
        public IRobotStructuralAxisGrid Get(int index) { return grids[index - 1]; }

        /// <summary>The 1-based index of the grid of the name, 0 when there is none.</summary>
        public int FindByName(string name) { return grids.FindIndex(g => g.Name == name) + 1; }

        public void Delete(int index) { grids.RemoveAt(index - 1); }
    }

    public partial class RobotStructuralAxisGridCartesianClass
    {
        internal RobotStructuralAxisGridMngrClass Manager;

        public void Save() { Manager?.Keep(this); }
    }

    /// <summary>One direction of an axis grid: axes at positions, each with a label.</summary>
    public partial class RobotStructuralAxisSequenceListClass
    {
        private readonly List<KeyValuePair<double, string>> axes = new List<KeyValuePair<double, string>>();

        public int AxisCount { get { return axes.Count; } }

        /// <summary>Adds count axes spaced by spacing after the last one (from StartPosition for the first).</summary>
        public void AddSequence(double spacing, int count)
        {
            for (int i = 0; i < count; i++)
            {
                double position = axes.Count == 0 ? StartPosition : axes[axes.Count - 1].Key + spacing;
                axes.Add(new KeyValuePair<double, string>(position, (axes.Count + 1).ToString()));
            }
        }

        public void Clear() { axes.Clear(); }

        public void GetAxis(int index, ref string label, ref double position, ref bool visible)
        {
            label = axes[index - 1].Value;
            position = axes[index - 1].Key;
            visible = true;
        }

        public void SetAxisLabel(int index, string label) { axes[index - 1] = new KeyValuePair<double, string>(axes[index - 1].Key, label); }
    }

    /// <summary>Extra parameters stored with the structure: schemas of named parameters, values per object number.</summary>
    public partial class RobotParamServerClass
    {
        private readonly RobotParamSchemaMngrClass schemas = new RobotParamSchemaMngrClass();

        public RobotParamSchemaMngr Schemas { get { return schemas; } }
    }

    public partial class RobotParamSchemaMngrClass
    {
        private readonly List<RobotParamSchemaClass> schemas = new List<RobotParamSchemaClass>();

        public int SchemaCount { get { return schemas.Count; } }

        /// <summary>The schema of the name: the one the project holds, else a new one.</summary>
        public RobotParamSchema Create(string name)
        {
            var existing = GetByName(name);
            if (existing != null) return existing;
            var s = new RobotParamSchemaClass();
            s.Def.Name = name;
            schemas.Add(s);
            return s;
        }

        public bool Exist(string name) { return GetByName(name) != null; }
        public RobotParamSchema Get(int index) { return schemas[index - 1]; }
        public RobotParamSchema GetByName(string name) { return schemas.FirstOrDefault(s => s.Def.Name == name); }
    }

    public partial class RobotParamSchemaClass
    {
        private readonly RobotParamSchemaDefClass def = new RobotParamSchemaDefClass();
        private readonly Dictionary<string, string> values = new Dictionary<string, string>();

        public RobotParamSchemaDef Def { get { return def; } }

        /// <summary>The value of the parameter of the object; false (and "") when it was never set.</summary>
        public bool GetParam(int number, string name, out string value)
        {
            if (values.TryGetValue(number + ":" + name, out value)) return true;
            value = "";
            return false;
        }

        public void SetParam(int number, string name, string value) { values[number + ":" + name] = value; }
    }

    public partial class RobotParamSchemaDefClass
    {
        private readonly List<IRobotParamDef> parameters = new List<IRobotParamDef>();

        public int ParamCount { get { return parameters.Count; } }
        public void AddParam(IRobotParamDef param) { parameters.Add(param); }
        public RobotParamDef GetParam(int index) { return (RobotParamDef)parameters[index - 1]; }
    }

    /// <summary>The print engine's page variables.</summary>
    public partial class RobotVariableMngrClass
    {
        private readonly Dictionary<string, string> values = new Dictionary<string, string>();

        public string GetValue(string name)
        {
            string v;
            return values.TryGetValue(name, out v) ? v : "";
        }

        public void SetValue(string name, string value) { values[name] = value; }
    }
}

namespace RobotOM
{
    /// <summary>Views by number; a view is made when first asked for.</summary>
    public partial class RobotViewMngrClass
    {
        private readonly Dictionary<int, RobotViewClass> views = new Dictionary<int, RobotViewClass>();

        public RobotView GetView(int number)
        {
            RobotViewClass v;
            if (!views.TryGetValue(number, out v)) views[number] = v = new RobotViewClass();
            return v;
        }
    }

    public partial class RobotViewClass
    {
        private readonly RobotViewDisplayParamsClass display = new RobotViewDisplayParamsClass();

        public RobotViewDisplayParams ParamsDisplay { get { return display; } }
    }

    /// <summary>Drawing backgrounds (DWG files) of the project, by number.</summary>
    public partial class RobotBackgroundMngrClass
    {
        private readonly SortedDictionary<int, RobotBackgroundClass> backgrounds = new SortedDictionary<int, RobotBackgroundClass>();

        public RobotBackground Create(string path, bool visible)
        {
            int number = backgrounds.Count == 0 ? 1 : backgrounds.Keys.Max() + 1;
            var b = new RobotBackgroundClass(path);
            backgrounds[number] = b;
            return b;
        }

        public RobotBackground Get(int number) { return backgrounds[number]; }
        public int[] GetAllNumbers() { return backgrounds.Keys.ToArray(); }
        public void Remove(int number) { backgrounds.Remove(number); }
    }

    public partial class RobotBackgroundClass
    {
        private readonly string path;
        private readonly RobotBackgroundInsertParamsClass insert = new RobotBackgroundInsertParamsClass();
        private readonly RobotBackgroundVisibilityRangeClass range = new RobotBackgroundVisibilityRangeClass();

        internal RobotBackgroundClass(string path) { this.path = path ?? ""; }

        public string Name { get { return System.IO.Path.GetFileName(path); } }
        public RobotBackgroundInsertParams InsertParams { get { return insert; } }
        public RobotBackgroundVisibilityRange VisibilityRange { get { return range; } }
    }

    /// <summary>Which attributes a view shows.</summary>
    public partial class RobotViewDisplayParamsClass
    {
        private readonly HashSet<IRobotViewDisplayAttributes> on = new HashSet<IRobotViewDisplayAttributes>();

        public bool IsOn(IRobotViewDisplayAttributes attribute) { return on.Contains(attribute); }

        public void Set(IRobotViewDisplayAttributes attribute, bool value)
        {
            if (value) on.Add(attribute);
            else on.Remove(attribute);
        }
    }

    public partial class RobotPrintEngineClass
    {
        private readonly RobotPageSetupClass page = new RobotPageSetupClass();

        public RobotPageSetup PageSetup { get { return page; } }
    }

    public partial class RobotMeshParamsClass
    {
        private readonly RobotSurfaceMeshParamsClass surface = new RobotSurfaceMeshParamsClass();

        public RobotSurfaceMeshParams SurfaceParams { get { return surface; } }
    }

    /// <summary>
    /// The calculation engine. The stand-in does no finite-element analysis: GenerateModel and Calculate
    /// report failure (0), and results are only what the host stored.
    /// </summary>
    public partial class RobotCalcEngineClass
    {
        private readonly RobotAnalysisParamsClass analysis = new RobotAnalysisParamsClass();
        private readonly RobotGenerationParamsClass generation = new RobotGenerationParamsClass();

        public RobotAnalysisParams AnalysisParams { get { return analysis; } }
        public RobotGenerationParams GenerationParams { get { return generation; } }
        public int GenerateModel() { return 0; }
        public int Calculate() { return 0; }
    }
}
