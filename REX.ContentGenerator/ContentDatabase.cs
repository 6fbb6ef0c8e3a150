// REX.ContentGenerator (the program's own content generator): the section, material, rebar and bolt
// databases it consults. They ship as small XML files (Data/Sections.xml, Materials.xml, Rebars.xml,
// Bolts.xml), embedded in the assembly as resources "REX.ContentGenerator.Data.<file>". A file of the same
// name in a folder "REX.ContentGenerator/Data" beside the assembly takes their place, and a path that a
// caller passes (a file of that format, or a folder holding one) takes the place of both.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using REX.ContentGenerator.Families;

namespace REX.ContentGenerator
{
    internal static class ContentDatabase
    {
        public const string SectionsFile = "Sections.xml";
        public const string MaterialsFile = "Materials.xml";
        public const string RebarsFile = "Rebars.xml";
        public const string BoltsFile = "Bolts.xml";

        private static readonly Dictionary<string, XDocument> s_cache = new Dictionary<string, XDocument>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Drops the databases read, so that the next request reads them again.</summary>
        public static void Release()
        {
            lock (s_cache) s_cache.Clear();
        }

        /// <summary>
        /// The database file of the given name: from the caller's path when it names such a file or a
        /// folder holding one, else from beside the assembly, else from the embedded resources.
        /// </summary>
        public static XDocument Load(string fileName, string path)
        {
            string file = FindFile(fileName, path);
            string key = file ?? ("resource:" + fileName);
            lock (s_cache)
            {
                XDocument doc;
                if (s_cache.TryGetValue(key, out doc)) return doc;
                if (file != null)
                    doc = XDocument.Load(file);
                else
                {
                    using (Stream s = typeof(ContentDatabase).Assembly.GetManifestResourceStream("REX.ContentGenerator.Data." + fileName))
                        doc = s == null ? new XDocument(new XElement("Empty")) : XDocument.Load(s);
                }
                s_cache[key] = doc;
                return doc;
            }
        }

        private static string FindFile(string fileName, string path)
        {
            if (!string.IsNullOrEmpty(path))
            {
                try
                {
                    string p = path.Replace('\\', Path.DirectorySeparatorChar);
                    if (File.Exists(p) && string.Equals(Path.GetFileName(p), fileName, StringComparison.OrdinalIgnoreCase)) return p;
                    if (Directory.Exists(p) && File.Exists(Path.Combine(p, fileName))) return Path.Combine(p, fileName);
                }
                catch (ArgumentException) { }
            }
            string dir = Path.GetDirectoryName(typeof(ContentDatabase).Assembly.Location) ?? string.Empty;
            string beside = Path.Combine(Path.Combine(Path.Combine(dir, "REX.ContentGenerator"), "Data"), fileName);
            return File.Exists(beside) ? beside : null;
        }

        /// <summary>The databases (Database elements) of a file, the named one first when dbName is given.</summary>
        public static IEnumerable<XElement> Databases(string fileName, string path, string dbName)
        {
            List<XElement> all = Load(fileName, path).Root.Elements("Database").ToList();
            if (!string.IsNullOrEmpty(dbName))
            {
                XElement named = all.FirstOrDefault(d => Named(d, dbName));
                if (named != null) { all.Remove(named); all.Insert(0, named); }
            }
            return all;
        }

        /// <summary>
        /// Whether a database answers to a name: its own (Name) or the name of the file under which the
        /// detailing host's catalogues keep it (File, e.g. "EUROpro" for sections, "RmatEURO" for materials).
        /// </summary>
        public static bool Named(XElement database, string dbName)
        {
            return Same((string)database.Attribute("Name"), dbName) || Same((string)database.Attribute("File"), dbName);
        }

        /// <summary>
        /// The name that the items of a database carry as their DBName: the name of its file in the
        /// catalogues (File, "EUROpro", "RmatEURO"), its own name when it has no file.
        /// </summary>
        public static string DBName(XElement database)
        {
            string file = Text(database, "File");
            return file.Length > 0 ? file : Text(database, "Name");
        }

        /// <summary>
        /// The name a section stands for: its name, or, when the name carries no size (a series: "HEA" with
        /// DIM1 200; "L" with 100, 100, 10), the series followed by its sizes ("HEA 200", "L 100x100x10").
        /// </summary>
        public static string SectionName(REXDBItemNames d)
        {
            string name = d.NAME ?? string.Empty;
            if (name.Any(char.IsDigit) || d.DIM1 <= 0) return name;
            return name + " " + Sizes(d);
        }

        private static string Sizes(REXDBItemNames d)
        {
            return string.Join("x", new[] { d.DIM1, d.DIM2, d.DIM3 }.TakeWhile(v => v > 0).Select(v => v.ToString("0.###", CultureInfo.InvariantCulture)).ToArray());
        }

        public static bool Same(string a, string b)
        {
            return Normalize(a) == Normalize(b);
        }

        /// <summary>A name without blanks, dashes and case: "HEB 100", "HEB100" and "heb-100" are one.</summary>
        public static string Normalize(string s)
        {
            if (s == null) return string.Empty;
            char[] chars = s.Where(c => !char.IsWhiteSpace(c) && c != '-' && c != '_').Select(char.ToUpperInvariant).ToArray();
            return new string(chars);
        }

        public static double Num(XElement e, string attribute)
        {
            string v = (string)e.Attribute(attribute);
            double d;
            return v != null && double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0.0;
        }

        public static string Text(XElement e, string attribute)
        {
            return (string)e.Attribute(attribute) ?? string.Empty;
        }

        public static ESectionType ParseShape(string shape)
        {
            switch (Normalize(shape))
            {
                case "I": return ESectionType.I;
                case "T": return ESectionType.T;
                case "L": return ESectionType.L;
                case "RHS": case "RECT": return ESectionType.RHS;
                case "BOX": case "SHS": return ESectionType.Box;
                case "CHS": case "TUBE": return ESectionType.Tube;
                case "PHI": case "ROUND": return ESectionType.Phi;
                default: return ESectionType.Undefined;
            }
        }

        public static EMaterial ParseMaterial(string kind)
        {
            EMaterial m;
            return Enum.TryParse(kind, true, out m) ? m : EMaterial.Other;
        }

        // ---- Sections --------------------------------------------------------------------------

        public static REXSectionDBDescription ReadSection(XElement database, XElement section)
        {
            REXSectionDBDescription d = new REXSectionDBDescription(DBName(database));
            d.Description.NAME = Text(section, "Name");
            d.Description.NAME1 = Text(section, "Alias");
            d.Description.SHAPE_TYPE = Text(section, "Shape");
            d.SectionType = ParseShape(d.Description.SHAPE_TYPE);
            double[] numbers = System.Text.RegularExpressions.Regex.Matches(d.Description.NAME, @"\d+(\.\d+)?")
                .Cast<System.Text.RegularExpressions.Match>().Select(m => double.Parse(m.Value, CultureInfo.InvariantCulture)).ToArray();
            d.Description.DIM1 = numbers.Length > 0 ? numbers[0] : 0.0;
            d.Description.DIM2 = numbers.Length > 1 ? numbers[1] : 0.0;
            d.Description.DIM3 = numbers.Length > 2 ? numbers[2] : 0.0;
            // a name of a series and its sizes ("HEA 200") is kept as the series ("HEA"), sized by DIM1 ...
            string series = new string(d.Description.NAME.TakeWhile(c => !char.IsDigit(c)).ToArray()).Trim();
            if (series.Length > 0 && d.DIM1 > 0 && series + " " + Sizes(d.Description) == d.Description.NAME)
                d.Description.NAME = series;
            REXSectionParamDimensions dims = new REXSectionParamDimensions
            {
                h = Num(section, "h"), b = Num(section, "b"), d = Num(section, "d"),
                tw = Num(section, "tw"), tf = Num(section, "tf"), t = Num(section, "t"),
            };
            SectionProperties.SetCentroidDistances(d.SectionType == ESectionType.Undefined ? ESectionType.RHS : d.SectionType, dims);
            d.Dimensions = REXSectionDBDimensions.FromParam(dims);
            d.Characteristics.A = Num(section, "A");
            d.Characteristics.IX = Num(section, "IX");
            d.Characteristics.IY = Num(section, "IY");
            d.Characteristics.IZ = Num(section, "IZ");
            return d;
        }

        /// <summary>The sections whose name or alias is the given name; every section when name is empty.</summary>
        public static List<REXSectionDBDescription> FindSections(string path, string dbName, string name, bool allDatabases)
        {
            List<REXSectionDBDescription> found = new List<REXSectionDBDescription>();
            foreach (XElement db in Databases(SectionsFile, path, dbName))
            {
                if (!allDatabases && !string.IsNullOrEmpty(dbName) && !Named(db, dbName)) continue;
                foreach (XElement s in db.Elements("Section"))
                    if (string.IsNullOrEmpty(name) || Same(Text(s, "Name"), name) || Same(Text(s, "Alias"), name))
                        found.Add(ReadSection(db, s));
            }
            return found;
        }

        // ---- Materials -------------------------------------------------------------------------

        public static REXMaterialDBDescription ReadMaterial(XElement database, XElement material)
        {
            REXMaterialDBDescription d = new REXMaterialDBDescription(DBName(database));
            d.Description.NAME = Text(material, "Name");
            d.MaterialType = ParseMaterial(Text(material, "Type"));
            REXMaterialCharacteristics c = d.Characteristics;
            c.E = Num(material, "E");
            c.NU = Num(material, "NU");
            c.KIRCHOFF = Num(material, "KIRCHOFF");
            c.RO = Num(material, "RO") * 9.80665; // the file's density (kg/m3) as the unit weight (N/m3) that RO holds for the modules
            c.LX = Num(material, "LX");
            c.RE = Num(material, "RE");
            c.RT = Num(material, "RT");
            c.CS = Num(material, "CS");
            c.GMEAN = Num(material, "GMEAN");
            c.DAMPCOEF = Num(material, "DAMPCOEF");
            return d;
        }

        /// <summary>The materials of that name (every material where the name is null; an empty name is no material's).</summary>
        public static List<REXMaterialDBDescription> FindMaterials(string path, string dbName, string name, bool allDatabases)
        {
            List<REXMaterialDBDescription> found = new List<REXMaterialDBDescription>();
            foreach (XElement db in Databases(MaterialsFile, path, dbName))
            {
                if (!allDatabases && !string.IsNullOrEmpty(dbName) && !Named(db, dbName)) continue;
                foreach (XElement m in db.Elements("Material"))
                    if (name == null || Same(Text(m, "Name"), name))
                        found.Add(ReadMaterial(db, m));
            }
            return found;
        }

        /// <summary>The first material of the given kind, or null.</summary>
        public static REXMaterialDBDescription FirstMaterialOfKind(EMaterial kind)
        {
            foreach (XElement db in Databases(MaterialsFile, null, null))
                foreach (XElement m in db.Elements("Material"))
                    if (ParseMaterial(Text(m, "Type")) == kind) return ReadMaterial(db, m);
            return null;
        }

        // ---- Rebars ----------------------------------------------------------------------------

        /// <summary>
        /// Fills a rebar bar type request from the rebar database: the bar of its BarSize, in its steel.
        /// The database of the request's name is searched first, then the others. False when no database
        /// holds the bar size.
        /// </summary>
        public static bool FillRebar(REXRebarBarTypeDescription request)
        {
            // A database that lists the steel asked for is taken first; then any that has the bar size.
            return FillRebar(request, true) || FillRebar(request, false);
        }

        private static bool FillRebar(REXRebarBarTypeDescription request, bool steelMustBeListed)
        {
            foreach (XElement db in Databases(RebarsFile, request.Directory, request.DBName))
            {
                if (steelMustBeListed && !string.IsNullOrEmpty(request.Steel) &&
                    !db.Elements("Steel").Any(s => Same(Text(s, "Name"), request.Steel)))
                    continue;
                XElement bar = db.Elements("Bar").FirstOrDefault(b => Same(Text(b, "Size"), request.BarSize) || Same(Text(b, "Size"), TrimSizePrefix(request.BarSize)));
                if (bar == null) continue;
                request.BarDiameter = Num(bar, "Diameter");
                request.StandardBendDiamBar = Num(bar, "StandardBendDiamBar");
                request.StandardBendDiamHook = Num(bar, "StandardBendDiamHook");
                request.StirrupBendDiamBar = Num(bar, "StirrupBendDiamBar");
                request.StirrupBendDiamHook = Num(bar, "StirrupBendDiamHook");
                request.BarHook.Angle90 = Num(bar, "BarHook90");
                request.BarHook.Angle135 = Num(bar, "BarHook135");
                request.BarHook.Angle180 = Num(bar, "BarHook180");
                request.StirrupHook.Angle90 = Num(bar, "StirrupHook90");
                request.StirrupHook.Angle135 = Num(bar, "StirrupHook135");
                request.StirrupHook.Angle180 = Num(bar, "StirrupHook180");
                return true;
            }
            return false;
        }

        /// <summary>The bar types of the named rebar database (the first when none is named): each bar size in each steel.</summary>
        public static List<REXRebarBarTypeDescription> RebarBarTypes(string path, string dbName)
        {
            List<REXRebarBarTypeDescription> list = new List<REXRebarBarTypeDescription>();
            XElement db = Databases(RebarsFile, path, dbName).FirstOrDefault();
            if (db == null) return list;
            List<string> steels = db.Elements("Steel").Select(s => Text(s, "Name")).DefaultIfEmpty(string.Empty).ToList();
            foreach (string steel in steels)
                foreach (XElement bar in db.Elements("Bar"))
                {
                    REXRebarBarTypeDescription d = new REXRebarBarTypeDescription(Text(db, "Name")) { Directory = path ?? string.Empty, BarSize = Text(bar, "Size"), Steel = steel };
                    if (FillRebar(d)) list.Add(d);
                }
            return list;
        }

        /// <summary>"#12", "D12", "12mm" and "12" are the same bar size.</summary>
        private static string TrimSizePrefix(string size)
        {
            if (string.IsNullOrEmpty(size)) return string.Empty;
            string s = size.Trim().TrimStart('#', 'D', 'd', 'T', 'Ø', 'φ');
            if (s.EndsWith("mm", StringComparison.OrdinalIgnoreCase)) s = s.Substring(0, s.Length - 2);
            return s.Trim();
        }

        // ---- Bolts -----------------------------------------------------------------------------

        public static List<REXBoltDescription> Bolts(string path)
        {
            List<REXBoltDescription> list = new List<REXBoltDescription>();
            foreach (XElement db in Databases(BoltsFile, path, null))
                foreach (XElement b in db.Elements("Bolt"))
                    list.Add(new REXBoltDescription
                    {
                        DBName = Text(db, "Name"),
                        Symbol = Text(b, "Symbol"),
                        Diameter = Num(b, "Diameter"),
                        HeadDiag = Num(b, "HeadDiag"),
                        HeadHeight = Num(b, "HeadHeight"),
                    });
            return list;
        }

        public static List<REXBoltClassDescription> BoltClasses(string path)
        {
            List<REXBoltClassDescription> list = new List<REXBoltClassDescription>();
            foreach (XElement db in Databases(BoltsFile, path, null))
                foreach (XElement b in db.Elements("BoltClass"))
                    list.Add(new REXBoltClassDescription
                    {
                        DBName = Text(db, "Name"),
                        Symbol = Text(b, "Symbol"),
                        Fy = Num(b, "Fy"),
                        Fu = Num(b, "Fu"),
                    });
            return list;
        }
    }
}
