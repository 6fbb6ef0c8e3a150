// REX.ContentGenerator (the program's own content generator): the database side. REXFamilyConverter
// turns a module's request (a description, an alias, a kind) into a family type read from the content
// databases (see ContentDatabase), and lays out bars (GetRebar ...) for RVTFamilyConverter to place.
using System;
using System.Collections.Generic;
using System.Linq;
using REX.Common.Geometry;
using REX.ContentGenerator.Families;

namespace REX.ContentGenerator.Converters
{
    /// <summary>
    /// How the converter reaches its databases. The files are plain and read the same way in every
    /// mode; the modes are kept for the callers that set them.
    /// </summary>
    public enum EDBAccess
    {
        x86 = 0,
        EDBAccess32 = x86,
        x64 = 1,
        EDBAccess64 = x64,
        Full = x64,
        Read = x64,
        ReadOnly = x64,
        ReadWrite = x64,
        DBAuto = x64,
        DB_Preference = x64,
        LocalFile = x64,
        live = x64,
        OnlyDirectAccess = x64,
        IfNotExistsTryReadAndCreateInUserPath = x64,
        FamiliesLoad_And_TypeLoad = x64,
        REX_GENERATOR_DBACCESS_TEMPORARY_FILE = x64,
        e_None = x64,
        Beam = x64,
    }

    /// <summary>The settings of a converter.</summary>
    public class REXFamilyConverterSettings
    {
        public EDBAccess DatabaseAccess = EDBAccess.x64;

        /// <summary>When true, a search goes through every database, not only the named one.</summary>
        public bool MultiSearch = true;

        /// <summary>When true, a bar's shape is also matched mirrored.</summary>
        public bool MirroredShapeAnalysis = true;

        /// <summary>When true, a bar's shape is matched only among the shapes of its code.</summary>
        public bool CodeFilteredShapeAnalysis = true;

        /// <summary>Kept for the callers: the databases are read once and may be shared by threads.</summary>
        public bool MultiThread;

        /// <summary>When true, the databases read are dropped after each request and read again on the next.</summary>
        public bool ReleaseDBAfterEachAction;
    }

    /// <summary>
    /// Finds the family types that modules ask for in the content databases.
    /// </summary>
    public class REXFamilyConverter
    {
        public REXFamilyConverter()
        {
            Settings = new REXFamilyConverterSettings();
        }

        public REXFamilyConverterSettings Settings { get; set; }

        /// <summary>Releases the databases (the files are read once and kept; nothing to release).</summary>
        public void Close() { }

        #region Family types from the databases

        /// <summary>
        /// The family type for a description: a rebar bar type filled from the rebar database (by bar
        /// size and steel), a section or material looked up by name in its database, a parametric section
        /// as given. Null when the database has no such item.
        /// </summary>
        public REXFamilyType GetFamily(REXDescription description, EElementType elementType, EMaterial material, ECategoryType category)
        {
            try { return FindFamily(description, elementType, material); }
            finally { if (Settings.ReleaseDBAfterEachAction) ContentDatabase.Release(); }
        }

        private REXFamilyType FindFamily(REXDescription description, EElementType elementType, EMaterial material)
        {
            REXRebarBarTypeDescription bar = description as REXRebarBarTypeDescription;
            if (bar != null)
            {
                REXRebarBarTypeDescription found = (REXRebarBarTypeDescription)bar.Clone();
                if (!ContentDatabase.FillRebar(found)) return null;
                REXFamilyType_RebarBarType ft = new REXFamilyType_RebarBarType();
                ft.Parameters = found;
                ft.FamilyName = RebarFamilyName;
                ft.TypeName = found.GetName();
                return ft;
            }

            REXSectionDBDescription section = description as REXSectionDBDescription;
            if (section != null)
            {
                REXSectionDBDescription found = FindSection(section.Directory, section.DBName, ContentDatabase.SectionName(section.Description), Settings.MultiSearch);
                if (found == null) return null;
                REXFamilyType_DBSection ft = new REXFamilyType_DBSection();
                ft.Parameters = found;
                ft.ElementType = elementType;
                ft.Material = material == EMaterial.Unknown ? EMaterial.Steel : material;
                ft.FamilyName = SectionFamilyName(found);
                ft.TypeName = found.GetName();
                return ft;
            }

            REXMaterialDBDescription mat = description as REXMaterialDBDescription;
            if (mat != null)
            {
                List<REXMaterialDBDescription> list = ContentDatabase.FindMaterials(mat.Directory, mat.DBName, mat.GetName(), Settings.MultiSearch);
                if (list.Count == 0) return null;
                return MaterialFamily(list[0], elementType);
            }

            REXSectionParamDescription param = description as REXSectionParamDescription;
            if (param != null)
            {
                REXFamilyType_ParamSection ft = new REXFamilyType_ParamSection();
                ft.Parameters = (REXSectionParamDescription)param.Clone();
                ft.ElementType = elementType;
                ft.Material = material;
                ft.FamilyName = ParamSectionFamilyName(param.SectionType, material);
                ft.TypeName = ParamSectionTypeName(param);
                return ft;
            }

            REXBoltDescription bolt = description as REXBoltDescription;
            if (bolt != null)
            {
                REXBoltDescription found = ContentDatabase.Bolts(bolt.Directory).FirstOrDefault(b => ContentDatabase.Same(b.Symbol, bolt.Symbol));
                return found == null ? null : BoltFamily(found);
            }

            REXBoltClassDescription boltClass = description as REXBoltClassDescription;
            if (boltClass != null)
            {
                REXBoltClassDescription found = ContentDatabase.BoltClasses(boltClass.Directory).FirstOrDefault(b => ContentDatabase.Same(b.Symbol, boltClass.Symbol));
                return found == null ? null : BoltClassFamily(found);
            }
            return null;
        }

        /// <summary>Every family type of a kind in the databases (path: a database file or folder; empty for the shipped ones).</summary>
        public List<REXFamilyType> GetFamilies(string path, ECategoryType category)
        {
            List<REXFamilyType> list = new List<REXFamilyType>();
            switch (category)
            {
                case ECategoryType.Bolts:
                    foreach (REXBoltDescription b in ContentDatabase.Bolts(path)) list.Add(BoltFamily(b));
                    break;
                case ECategoryType.BoltClass:
                    foreach (REXBoltClassDescription b in ContentDatabase.BoltClasses(path)) list.Add(BoltClassFamily(b));
                    break;
                case ECategoryType.Material:
                    foreach (REXMaterialDBDescription m in ContentDatabase.FindMaterials(path, null, null, true)) list.Add(MaterialFamily(m, EElementType.Undefined));
                    break;
                case ECategoryType.RebarBarType:
                    return GetFamilies(path, null, category);
                case ECategoryType.Section:
                    foreach (REXSectionDBDescription s in ContentDatabase.FindSections(path, null, null, true))
                    {
                        REXFamilyType_DBSection ft = new REXFamilyType_DBSection();
                        ft.Parameters = s;
                        ft.Material = EMaterial.Steel;
                        ft.FamilyName = SectionFamilyName(s);
                        ft.TypeName = s.GetName();
                        list.Add(ft);
                    }
                    break;
            }
            return list;
        }

        /// <summary>Every family type of a kind in the named database of a folder (rebar bar types: one per bar size and steel).</summary>
        public List<REXFamilyType> GetFamilies(string path, string dbName, ECategoryType category)
        {
            if (category != ECategoryType.RebarBarType)
            {
                List<REXFamilyType> all = GetFamilies(path, category);
                return string.IsNullOrEmpty(dbName) ? all : all.Where(f => { REXDBDescription d = f.Description as REXDBDescription; return d == null || ContentDatabase.Same(d.DBName, dbName); }).ToList();
            }
            List<REXFamilyType> bars = new List<REXFamilyType>();
            foreach (REXRebarBarTypeDescription d in ContentDatabase.RebarBarTypes(path, dbName))
            {
                REXFamilyType_RebarBarType ft = new REXFamilyType_RebarBarType();
                ft.Parameters = d;
                ft.FamilyName = RebarFamilyName;
                ft.TypeName = d.GetName();
                bars.Add(ft);
            }
            return bars;
        }

        /// <summary>
        /// The database items that a family type names: the sections (or materials) of its name or alias,
        /// in the named database first, in every database when Settings.MultiSearch is on.
        /// </summary>
        public List<REXDBDescription> GetDBList(REXFamilyType family, string dbName, string path, ECategoryType category)
        {
            List<REXDBDescription> list = new List<REXDBDescription>();
            if (family == null) return list;
            REXFamilyType_Material material = family as REXFamilyType_Material;
            if (material != null || category == ECategoryType.Material)
            {
                string name = material != null && material.Parameters.GetName() != string.Empty ? material.Parameters.GetName() : family.TypeName;
                list.AddRange(ContentDatabase.FindMaterials(path, dbName, name, Settings.MultiSearch).Cast<REXDBDescription>());
                return list;
            }
            REXFamilyType_DBSection section = family as REXFamilyType_DBSection;
            string sectionName = section != null && section.Parameters.GetName() != string.Empty ? section.Parameters.GetName() : family.TypeName;
            list.AddRange(ContentDatabase.FindSections(path, dbName, sectionName, Settings.MultiSearch).Cast<REXDBDescription>());
            return list;
        }

        /// <summary>The same, in the database that the family type names.</summary>
        public List<REXDBDescription> GetDBList(REXFamilyType family, string path, ECategoryType category)
        {
            REXDBDescription d = family == null ? null : family.Description as REXDBDescription;
            return GetDBList(family, d == null ? null : d.DBName, path, category);
        }

        /// <summary>
        /// A family type that only names an item (alias) of a database: a section or a material, with the
        /// database that holds it when one does. Its description is what GetFamily and GetDBList take.
        /// </summary>
        public REXFamilyType GetEmptyFamilyOfAlias(EElementType elementType, string alias, ECategoryType category)
        {
            if (category == ECategoryType.Material)
            {
                REXFamilyType_Material m = new REXFamilyType_Material();
                m.ElementType = elementType;
                m.Parameters.Name = alias ?? string.Empty;
                m.TypeName = m.Parameters.Name;
                REXMaterialDBDescription found = ContentDatabase.FindMaterials(null, null, alias, true).FirstOrDefault();
                if (found != null) m.Parameters.DBName = found.DBName;
                return m;
            }
            REXFamilyType_DBSection ft = new REXFamilyType_DBSection();
            ft.ElementType = elementType;
            ft.Parameters.Description.NAME = alias ?? string.Empty;
            ft.TypeName = ft.Parameters.Description.NAME;
            REXSectionDBDescription s = ContentDatabase.FindSections(null, null, alias, true).FirstOrDefault();
            if (s != null)
            {
                ft.Parameters.DBName = s.DBName;
                ft.Parameters.Description = s.Description;
                ft.FamilyName = SectionFamilyName(s);
            }
            return ft;
        }

        /// <summary>The database name of a section given by its alias; the alias itself when no database knows it.</summary>
        public string GetNameForAlias(string alias, ECategoryType category)
        {
            REXSectionDBDescription s = ContentDatabase.FindSections(null, null, alias, true).FirstOrDefault();
            return s == null ? alias : s.GetName();
        }

        /// <summary>An empty family type of a kind, for the caller to fill: a parametric section, a section, a material.</summary>
        public REXFamilyType GetFamilyTemplate(EElementType elementType, EMaterial material, ECategoryType category)
        {
            REXFamilyType ft;
            switch (category)
            {
                case ECategoryType.Profile:
                    ft = new REXFamilyType_ParamSection();
                    break;
                case ECategoryType.Material:
                    ft = new REXFamilyType_Material();
                    break;
                case ECategoryType.RebarBarType:
                    ft = new REXFamilyType_RebarBarType();
                    break;
                default:
                    ft = new REXFamilyType_DBSection();
                    break;
            }
            ft.ElementType = elementType;
            ft.Material = material;
            return ft;
        }

        /// <summary>
        /// A material family type of the given name: the database's material of that name, else the first
        /// of the kind renamed, else one with only the name and kind.
        /// </summary>
        public REXFamilyType GetFamilyDefault(EElementType elementType, EMaterial material, ECategoryType category, string name)
        {
            REXMaterialDBDescription found = ContentDatabase.FindMaterials(null, null, name, true).FirstOrDefault();
            if (found == null)
            {
                found = ContentDatabase.FirstMaterialOfKind(material) ?? new REXMaterialDBDescription();
                found.Name = name ?? string.Empty;
                found.DBName = string.Empty;
                found.MaterialType = material;
            }
            return MaterialFamily(found, elementType);
        }

        #endregion

        #region Bars

        /// <summary>A bar along a polyline (points in metres) in the plane of the given normal.</summary>
        public REXFamilyType_Rebar GetRebar(List<REXxyz> points, REXxyz normal, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd, string shapeDbName)
        {
            return GetRebar(points, normal, barType, stirrup, hookStart, hookEnd, shapeDbName, string.Empty, false);
        }

        public REXFamilyType_Rebar GetRebar(List<REXxyz> points, REXxyz normal, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd, string shapeDbName, bool filteredByCode)
        {
            return GetRebar(points, normal, barType, stirrup, hookStart, hookEnd, shapeDbName, string.Empty, filteredByCode);
        }

        public REXFamilyType_Rebar GetRebar(List<REXxyz> points, REXxyz normal, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd, string shapeDbName, string shapeDb)
        {
            return GetRebar(points, normal, barType, stirrup, hookStart, hookEnd, shapeDbName, shapeDb, false);
        }

        /// <summary>
        /// A bar along a polyline: its shape (segment lengths A, B, C ... and a code from their number),
        /// its local system, and its normal turned to the bar's own turning sense (Inversed then true).
        /// Null without a bar type or with fewer than two distinct points.
        /// </summary>
        public REXFamilyType_Rebar GetRebar(List<REXxyz> points, REXxyz normal, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd, string shapeDbName, string shapeDb, bool filteredByCode)
        {
            if (barType == null || points == null) return null;
            List<REXxyz> pts = new List<REXxyz>();
            foreach (REXxyz p in points)
                if (p != null && (pts.Count == 0 || Distance(pts[pts.Count - 1], p) > 1e-9)) pts.Add(new REXxyz(p.x, p.y, p.z));
            if (pts.Count < 2) return null;

            REXFamilyType_Rebar bar = NewBar(ERebarPath.Polyline, barType, stirrup, hookStart, hookEnd, shapeDbName, shapeDb);
            bar.Points = pts;
            REXxyz n = Unit(normal) ?? new REXxyz(0, 0, 1);
            REXxyz own = PolylineNormal(pts);
            if (own != null && Dot(own, n) < 0)
            {
                n = new REXxyz(-n.x, -n.y, -n.z);
                bar.Inversed = true;
            }
            bar.Normal = n;
            bar.Origin = new REXxyz(pts[0].x, pts[0].y, pts[0].z);
            bar.Vector = Unit(Sub(pts[1], pts[0]));
            SetSystems(bar, bar.Origin, bar.Vector, n);

            REXRebarShapeDimensions dims = bar.Shape.Parameters.Dimensions;
            for (int i = 0; i + 1 < pts.Count && i < REXRebarShapeDimensions.Letters.Length; i++)
                dims.SetValue(REXRebarShapeDimensions.Letters[i], Distance(pts[i], pts[i + 1]));
            dims.R = barType.Parameters.StandardBendDiamBar / 2.0;
            bool closed = pts.Count > 3 && Distance(pts[0], pts[pts.Count - 1]) < 1e-6;
            bar.Shape.Parameters.Code = closed ? "C" + (pts.Count - 1).ToString("00") : (pts.Count - 2).ToString("00");
            bar.Shape.TypeName = bar.Shape.Parameters.Code;
            return bar;
        }

        /// <summary>A bar bent to a circle (or an arc of the given developed length) about a centre, in metres.</summary>
        public REXFamilyType_Rebar GetRoundRebar(REXxyz center, REXxyz normal, double diameter, double length, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd)
        {
            if (barType == null || center == null || diameter <= 0) return null;
            REXFamilyType_Rebar bar = NewBar(ERebarPath.Circle, barType, stirrup, hookStart, hookEnd, string.Empty, string.Empty);
            bar.Normal = Unit(normal) ?? new REXxyz(0, 0, 1);
            bar.Origin = new REXxyz(center.x, center.y, center.z);
            bar.Diameter = diameter;
            bar.Length = length > 0 ? Math.Min(length, Math.PI * diameter) : Math.PI * diameter;
            bar.Vector = Perpendicular(bar.Normal);
            SetSystems(bar, bar.Origin, bar.Vector, bar.Normal);
            bar.Shape.Parameters.Code = "R";
            bar.Shape.Parameters.Dimensions.A = diameter;
            bar.Shape.Parameters.Dimensions.B = bar.Length;
            return bar;
        }

        /// <summary>A spiral of the given diameter, height and pitch about an axis through the centre, in the units given.</summary>
        public REXFamilyType_Rebar GetSpiralRebar(REXxyz center, REXxyz axis, double diameter, double height, double pitch, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd)
        {
            if (barType == null || center == null || diameter <= 0 || height <= 0 || pitch <= 0) return null;
            REXFamilyType_Rebar bar = NewBar(ERebarPath.Spiral, barType, stirrup, hookStart, hookEnd, string.Empty, string.Empty);
            bar.Normal = Unit(axis) ?? new REXxyz(0, 0, 1);
            bar.Origin = new REXxyz(center.x, center.y, center.z);
            bar.Diameter = diameter;
            bar.Height = height;
            bar.Pitch = pitch;
            bar.Vector = Perpendicular(bar.Normal);
            SetSystems(bar, bar.Origin, bar.Vector, bar.Normal);
            bar.Shape.Parameters.Code = "S";
            bar.Shape.Parameters.Dimensions.A = diameter;
            bar.Shape.Parameters.Dimensions.B = height;
            bar.Shape.Parameters.Dimensions.C = pitch;
            return bar;
        }

        private static REXFamilyType_Rebar NewBar(ERebarPath path, REXFamilyType_RebarBarType barType, bool stirrup,
            REXFamilyType_RebarHook hookStart, REXFamilyType_RebarHook hookEnd, string shapeDbName, string shapeDb)
        {
            REXFamilyType_Rebar bar = new REXFamilyType_Rebar();
            bar.Path = path;
            bar.BarType = barType;
            bar.Stirrup = stirrup;
            bar.HookStart = hookStart ?? new REXFamilyType_RebarHook();
            bar.HookEnd = hookEnd ?? new REXFamilyType_RebarHook();
            bar.HookStart.Parameters.Stirrup = bar.HookStart.Parameters.Stirrup || stirrup;
            bar.HookEnd.Parameters.Stirrup = bar.HookEnd.Parameters.Stirrup || stirrup;
            bar.ShapeDatabase = string.IsNullOrEmpty(shapeDb) ? (shapeDbName ?? string.Empty) : shapeDb;
            bar.FamilyName = barType.FamilyName;
            bar.TypeName = barType.TypeName;
            return bar;
        }

        private static void SetSystems(REXFamilyType_Rebar bar, REXxyz origin, REXxyz xAxis, REXxyz normal)
        {
            REXxyz x = xAxis ?? Perpendicular(normal);
            // X made perpendicular to the normal, Y = Z x X.
            double d = Dot(x, normal);
            x = Unit(new REXxyz(x.x - d * normal.x, x.y - d * normal.y, x.z - d * normal.z)) ?? Perpendicular(normal);
            REXxyz y = Cross(normal, x);
            bar.Trans3D_Loc.Origin = new[] { origin.x, origin.y, origin.z };
            bar.Trans3D_Loc.BasisX = new[] { x.x, x.y, x.z };
            bar.Trans3D_Loc.BasisY = new[] { y.x, y.y, y.z };
            bar.Trans3D_Loc.BasisZ = new[] { normal.x, normal.y, normal.z };
            double h = Dot(origin, normal);
            bar.Trans3D_2D.Origin = new[] { h * normal.x, h * normal.y, h * normal.z };
            bar.Trans3D_2D.BasisX = new[] { x.x, x.y, x.z };
            bar.Trans3D_2D.BasisY = new[] { y.x, y.y, y.z };
            bar.Trans3D_2D.BasisZ = new[] { normal.x, normal.y, normal.z };
            // the first point (centre) in the bar's own system, as the modules place it: Trans3D_Loc applied to Origin
            bar.Origin = new REXxyz(0, 0, 0);
        }

        #endregion

        #region Names and helpers

        internal const string RebarFamilyName = "Rebar Bar";

        internal static string SectionFamilyName(REXSectionDBDescription s)
        {
            string shape = string.IsNullOrEmpty(s.Description.SHAPE_TYPE) ? "Section" : s.Description.SHAPE_TYPE;
            return (string.IsNullOrEmpty(s.DBName) ? "REX" : s.DBName) + " " + shape;
        }

        internal static string ParamSectionFamilyName(ESectionType type, EMaterial material)
        {
            string kind = material == EMaterial.Concrete ? "Concrete" : material == EMaterial.Timber ? "Timber" : material == EMaterial.Steel ? "Steel" : "Parametric";
            string shape;
            switch (type)
            {
                case ESectionType.RHS: shape = "Rectangular"; break;
                case ESectionType.Phi: case ESectionType.CableRound: shape = "Round"; break;
                case ESectionType.Box: shape = "Box"; break;
                case ESectionType.Tube: shape = "Tube"; break;
                case ESectionType.T: shape = "T"; break;
                case ESectionType.L: shape = "L"; break;
                case ESectionType.I: shape = "I"; break;
                case ESectionType.BeamRounded: shape = "Rounded"; break;
                default: shape = "Section"; break;
            }
            return kind + "-" + shape;
        }

        /// <summary>A type name from the dimensions in millimetres, e.g. "300 x 600" or "D 400".</summary>
        internal static string ParamSectionTypeName(REXSectionParamDescription p)
        {
            Func<double, string> mm = v => Math.Round(v * 1000.0).ToString(System.Globalization.CultureInfo.InvariantCulture);
            switch (p.SectionType)
            {
                case ESectionType.Phi:
                case ESectionType.CableRound:
                    return "D " + mm(p.Dimensions.d > 0 ? p.Dimensions.d : p.Dimensions.b);
                case ESectionType.Tube:
                    return "D " + mm(p.Dimensions.d) + " x " + mm(p.Dimensions.t);
                case ESectionType.Box:
                    return mm(p.Dimensions.b) + " x " + mm(p.Dimensions.h) + " x " + mm(p.Dimensions.t);
                case ESectionType.T:
                case ESectionType.L:
                case ESectionType.I:
                    return mm(p.Dimensions.b) + " x " + mm(p.Dimensions.h) + " x " + mm(p.Dimensions.tw) + " x " + mm(p.Dimensions.tf);
                default:
                    return mm(p.Dimensions.b) + " x " + mm(p.Dimensions.h);
            }
        }

        internal static REXSectionDBDescription FindSection(string path, string dbName, string name, bool allDatabases)
        {
            return ContentDatabase.FindSections(path, dbName, name, allDatabases).FirstOrDefault()
                ?? (allDatabases ? null : ContentDatabase.FindSections(path, null, name, true).FirstOrDefault());
        }

        internal static REXFamilyType_Material MaterialFamily(REXMaterialDBDescription d, EElementType elementType)
        {
            REXFamilyType_Material ft = new REXFamilyType_Material();
            ft.Parameters = d;
            ft.ElementType = elementType;
            ft.Material = d.MaterialType;
            ft.FamilyName = "Material";
            ft.TypeName = d.GetName();
            return ft;
        }

        private static REXFamilyType_Bolt BoltFamily(REXBoltDescription d)
        {
            REXFamilyType_Bolt ft = new REXFamilyType_Bolt();
            ft.Parameters = d;
            ft.Material = EMaterial.Steel;
            ft.FamilyName = "Bolt";
            ft.TypeName = d.Symbol;
            return ft;
        }

        private static REXFamilyType_BoltClass BoltClassFamily(REXBoltClassDescription d)
        {
            REXFamilyType_BoltClass ft = new REXFamilyType_BoltClass();
            ft.Parameters = d;
            ft.Material = EMaterial.Steel;
            ft.FamilyName = "Bolt Class";
            ft.TypeName = d.Symbol;
            return ft;
        }

        internal static double Distance(REXxyz a, REXxyz b) { return Math.Sqrt((a.x - b.x) * (a.x - b.x) + (a.y - b.y) * (a.y - b.y) + (a.z - b.z) * (a.z - b.z)); }
        internal static REXxyz Sub(REXxyz a, REXxyz b) { return new REXxyz(a.x - b.x, a.y - b.y, a.z - b.z); }
        internal static double Dot(REXxyz a, REXxyz b) { return a.x * b.x + a.y * b.y + a.z * b.z; }
        internal static REXxyz Cross(REXxyz a, REXxyz b) { return new REXxyz(a.y * b.z - a.z * b.y, a.z * b.x - a.x * b.z, a.x * b.y - a.y * b.x); }

        internal static REXxyz Unit(REXxyz v)
        {
            if (v == null) return null;
            double l = Math.Sqrt(Dot(v, v));
            return l < 1e-12 ? null : new REXxyz(v.x / l, v.y / l, v.z / l);
        }

        /// <summary>A unit vector perpendicular to v.</summary>
        internal static REXxyz Perpendicular(REXxyz v)
        {
            REXxyz other = Math.Abs(v.z) < 0.9 ? new REXxyz(0, 0, 1) : new REXxyz(1, 0, 0);
            return Unit(Cross(other, v));
        }

        /// <summary>The normal that the polyline's bends turn about (sum of the cross products of its segments); null for a straight bar.</summary>
        private static REXxyz PolylineNormal(List<REXxyz> pts)
        {
            REXxyz sum = new REXxyz(0, 0, 0);
            for (int i = 0; i + 2 < pts.Count; i++)
            {
                REXxyz c = Cross(Sub(pts[i + 1], pts[i]), Sub(pts[i + 2], pts[i + 1]));
                sum = new REXxyz(sum.x + c.x, sum.y + c.y, sum.z + c.z);
            }
            return Unit(sum);
        }

        #endregion
    }
}
