using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using REX.Common;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using Geometry;

namespace FootingReinforcement
{
    /// <summary>
    /// Gives the folder the module's family files are in and checks the selection.
    /// </summary>
    internal interface IDirectoryProvider
    {
        string GetDirectory();
        bool CheckSelection();
        void ResetDatabases();
        void ClearDirectories();
    }

    /// <summary>
    /// Names of the bar standard and design code the rebar families are named after.
    /// </summary>
    internal interface NamingSource
    {
        string GetStandardName();
        string GetDesignCode();
    }

    /// <summary>
    /// Switches of the rebar generation.
    /// </summary>
    internal class RebarPluginSettings
    {
        public bool RebarPostGenerateCorrection;
    }

    internal class RebarPlugin
    {
        public readonly RebarPluginSettings Settings = new RebarPluginSettings();
    }

    /// <summary>
    /// The host model's rebar data for the footing command: bar types, hook types and cover
    /// types of the document, the bar and shape databases chosen, and the creation of the rebars
    /// on the footings the element counter holds: each bar once on every footing, in that footing's
    /// frame. Created rebars are kept by the id of the first, so their segments can be added after
    /// they are created.
    /// </summary>
    internal class RebarDataSource : IDirectoryProvider, NamingSource
    {
        private readonly REXExtension extension;
        private readonly RebarPlugin plugin = new RebarPlugin();
        private readonly Dictionary<int, List<Rebar>> created = new Dictionary<int, List<Rebar>>();
        private readonly Dictionary<int, List<Curve>> pendingCurves = new Dictionary<int, List<Curve>>();
        private readonly HashSet<int> stirrups = new HashSet<int>();
        private readonly Dictionary<int, double> spacings = new Dictionary<int, double>();
        private readonly List<string> errors = new List<string>();
        private ElementContext elements;
        private string barDatabase = "";
        private string shapeDatabase = "";
        private bool counting;
        private int createdCount;
        private RVTFamilyConverter converter;

        public RebarDataSource(REXExtension Extension)
        {
            extension = Extension;
        }

        private Document Document
        {
            get { return extension.Revit.CommandData().Application.ActiveUIDocument.Document; }
        }

        #region Set-up

        public void AttachElements(ElementContext context) { elements = context; }
        public RebarPlugin GetPlugin() { return plugin; }
        public void SetBarDatabase(string name) { barDatabase = name ?? ""; }
        public void SetShapeDatabase(string name) { shapeDatabase = name ?? ""; }
        public string GetDatabaseName() { return barDatabase; }
        public string GetProgramName() { return extension.ThisApplication.Context2.Product.Type.ToString(); }
        public void EnableCounting(bool value) { counting = value; createdCount = 0; }

        /// <summary>
        /// Forgets the rebars created so far; with keepErrors false the messages too.
        /// </summary>
        public void ResetData(bool keepErrors)
        {
            created.Clear();
            pendingCurves.Clear();
            stirrups.Clear();
            spacings.Clear();
            if (!keepErrors) errors.Clear();
        }

        public void Reset() { ResetData(false); }
        public void Close() { ResetData(true); }
        public string ErrorReport() { return string.Join("\n", errors.ToArray()); }

        /// <summary>
        /// The folder of the bar database file, the module's folder when none is chosen.
        /// </summary>
        public string GetDirectory()
        {
            string folder = barDatabase.Length > 0 ? Path.GetDirectoryName(barDatabase) : "";
            return string.IsNullOrEmpty(folder) ? AppDomain.CurrentDomain.BaseDirectory : folder;
        }

        /// <summary>
        /// Back to no bar or shape database chosen.
        /// </summary>
        public void ResetDatabases()
        {
            barDatabase = "";
            shapeDatabase = "";
        }

        /// <summary>
        /// As ResetDatabases; the folder then falls back to the module's folder.
        /// </summary>
        public void ClearDirectories()
        {
            ResetDatabases();
        }

        /// <summary>
        /// The bar standard: the bar database's name without folder and extension.
        /// </summary>
        public string GetStandardName()
        {
            return barDatabase.Length == 0 ? "" : Path.GetFileNameWithoutExtension(barDatabase);
        }

        public string GetDesignCode()
        {
            return GetStandardName();
        }

        public string GetFamilyPath()
        {
            return Path.Combine(GetDirectory(), shapeDatabase);
        }

        public bool CheckSelection()
        {
            return elements != null && elements.Count() > 0;
        }

        /// <summary>
        /// As CheckSelection; the document must also hold bar types to reinforce with.
        /// </summary>
        public bool CheckSelectionWithScale(bool alert)
        {
            bool ok = CheckSelection() && GetBarTypes().Count > 0;
            if (!ok && alert) errors.Add("No bar types in the model.");
            return ok;
        }

        #endregion

        #region Types of the document

        public ReadOnlyCollection<RebarBarType> GetBarTypes()
        {
            List<RebarBarType> list = new List<RebarBarType>();
            foreach (RebarBarType t in Document.RebarBarTypes) list.Add(t);
            return list.AsReadOnly();
        }

        public ReadOnlyCollection<RebarHookType> GetHookTypes()
        {
            List<RebarHookType> list = new List<RebarHookType>();
            foreach (RebarHookType t in Document.RebarHookTypes) list.Add(t);
            return list.AsReadOnly();
        }

        public ReadOnlyCollection<RebarBarType> GetListRebarBarType() { return GetBarTypes(); }
        public ReadOnlyCollection<BarBendingShape> GetListRebarBarTypeAPI() { return GetBendingShapes(); }
        public ReadOnlyCollection<RebarHookType> GetListRebarHookType() { return GetHookTypes(); }
        public ReadOnlyCollection<PolarSegment> GetListRebarHoopItemAPI() { return GetHookSegments(); }

        /// <summary>
        /// The rebars of the document.
        /// </summary>
        public ReadOnlyCollection<Rebar> GetRebars()
        {
            List<Rebar> list = new List<Rebar>();
            foreach (Element e in Document.AllElements)
                if (e is Rebar) list.Add((Rebar)e);
            return list.AsReadOnly();
        }

        /// <summary>
        /// The bar sizes of the document: one per bar type, with its steel as the only item.
        /// </summary>
        public ReadOnlyCollection<BarBendingShape> GetBendingShapes()
        {
            List<BarBendingShape> list = new List<BarBendingShape>();
            foreach (RebarBarType t in GetBarTypes())
                list.Add(new BarBendingShape(t.Name, GetBarDiameter(t), new BarItem(0, 0, 0, GetClassRebarByKeyNote(t))));
            return list.AsReadOnly();
        }

        /// <summary>
        /// The hook types as hook segments (name, angle in radians, length factor), after the entry
        /// of no hook (angle 0) that the lists start with: the pages put their own in its place, the
        /// defaults take it for straight bars and the third entry for stirrups.
        /// </summary>
        public ReadOnlyCollection<PolarSegment> GetHookSegments()
        {
            List<PolarSegment> list = new List<PolarSegment> { new PolarSegment(REX.DReinfFootingSpread.Resources.Strings.Texts.ComboNullText(), 0, 0d) };
            foreach (RebarHookType h in GetHookTypes())
                list.Add(new PolarSegment(h.Name, h.HookAngle, GetHookLengthFactor(h)));
            return list.AsReadOnly();
        }

        #endregion

        #region Bar types

        /// <summary>
        /// The bar type's diameter in base units (metres; the host gives feet).
        /// </summary>
        public double GetBarDiameter(RebarBarType barType) { return barType == null ? 0.0 : barType.BarDiameter * 0.3048; }
        public double GetTypeRebarBar(RebarBarType barType) { return GetBarDiameter(barType); }
        public string GetBarName(RebarBarType barType) { return barType == null ? "" : barType.Name; }

        /// <summary>
        /// Bend radius of a standard bar: twice the diameter.
        /// </summary>
        public double GetBendRadius(RebarBarType barType) { return 2.0 * GetBarDiameter(barType); }

        /// <summary>
        /// Bend (mandrel) diameter: four bar diameters for stirrups and ties, six for other bars.
        /// </summary>
        public double GetBendDiameter(RebarBarType barType, RebarStyle style)
        {
            return (style == RebarStyle.StirrupTie ? 4.0 : 6.0) * GetBarDiameter(barType);
        }

        /// <summary>
        /// Length of one bar of the type (the stock length), its yield force and its mass per
        /// length, read from the type's parameters; zero when the type has none.
        /// </summary>
        public double GetBarLenE(RebarBarType barType) { return ParameterValue(barType, "Length"); }
        public double GetBarForce(RebarBarType barType) { return ParameterValue(barType, "Yield Strength"); }
        public double GetBarMass(RebarBarType barType) { return ParameterValue(barType, "Mass"); }

        private static double ParameterValue(Element element, string name)
        {
            if (element == null) return 0.0;
            Parameter p = element.get_Parameter(name);
            return p == null ? 0.0 : p.AsDouble();
        }

        public MaterialSteel GetBarMaterial(RebarBarType barType)
        {
            if (barType == null) return null;
            Parameter p = barType.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
            return p == null ? null : Document.get_Element(p.AsElementId()) as MaterialSteel;
        }

        public string GetMaterialName(RebarBarType barType)
        {
            MaterialSteel material = GetBarMaterial(barType);
            return material == null ? "" : material.Name;
        }

        public NamedItem GetMaterial(RebarBarType barType)
        {
            NamedItem item = new NamedItem();
            item.SetName(GetMaterialName(barType));
            return item;
        }

        /// <summary>
        /// The steel of the bar type (its material's name).
        /// </summary>
        public RebarBarData GetClassRebarByKeyNote(RebarBarType barType)
        {
            RebarBarData data = new RebarBarData();
            data.SetName(GetMaterialName(barType));
            return data;
        }

        /// <summary>
        /// The bar type of the given size, by name, else by diameter.
        /// </summary>
        public RebarBarType GetBarType(BarBendingShape shape)
        {
            if (shape == null) return null;
            RebarBarType byDiameter = null;
            foreach (RebarBarType t in GetBarTypes())
            {
                if (t.Name == shape.GetName()) return t;
                if (byDiameter == null && Math.Abs(GetBarDiameter(t) - shape.GetDiameter()) < 1e-5) byDiameter = t;
            }
            return byDiameter;
        }

        #endregion

        #region Hook types

        public double GetHookAngle(RebarHookType hook) { return hook == null ? 0.0 : hook.HookAngle; }

        /// <summary>
        /// Hook extension in bar diameters: 4 for hooks of 135 degrees or more, 12 otherwise; none
        /// without a hook.
        /// </summary>
        public double GetHookLengthFactor(RebarHookType hook)
        {
            if (hook == null) return 0.0;
            return hook.HookAngle >= 0.75 * Math.PI - 1e-6 ? 4.0 : 12.0;
        }

        public double GetHookLengthMultiplier(RebarHookType hook) { return GetHookLengthFactor(hook); }
        public double GetForwardLengthFree(RebarHookType hook) { return GetHookAngle(hook); }
        public double GetForwardLengthMinAngle(RebarHookType hook) { return GetHookLengthFactor(hook); }

        /// <summary>
        /// The hook length the bar type gives the hook type, in bar diameters (the callers scale it
        /// by the diameter in metres); the hook's length factor when the type gives none.
        /// </summary>
        public double GetHookLength(RebarBarType barType, RebarHookType hook)
        {
            if (barType == null || hook == null) return 0.0;
            double length = barType.GetHookLength(hook.Id);
            return length > 0 && barType.BarDiameter > 0 ? length / barType.BarDiameter : GetHookLengthFactor(hook);
        }

        /// <summary>
        /// Hook length of a catalogue hook segment on a bar size, in bar diameters: its length
        /// factor.
        /// </summary>
        public double GetHookLength(BarBendingShape shape, PolarSegment hook)
        {
            if (shape == null || (object)hook == null) return 0.0;
            return hook.GetLengthFactor();
        }

        public RebarStyle GetRebarStyle(RebarHookType hook)
        {
            return hook == null ? RebarStyle.Standard : hook.Style;
        }

        /// <summary>
        /// The hook type of the hook segment's angle (within one degree): the one of its name, else
        /// one of the style, else any (the caller takes the rebar's style from the hook it gets);
        /// null for no hook segment or a straight end.
        /// </summary>
        public RebarHookType GetHookType(PolarSegment segment, RebarStyle style)
        {
            if ((object)segment == null || Math.Abs(segment.GetAngle()) < 1e-6) return null;
            RebarHookType best = null;
            foreach (RebarHookType h in GetHookTypes())
            {
                if (Math.Abs(h.HookAngle - segment.GetAngle()) >= Math.PI / 180.0) continue;
                if (h.Name == segment.GetName()) return h;
                if (best == null || (best.Style != style && h.Style == style)) best = h;
            }
            return best;
        }

        /// <summary>
        /// Name of the hook family: angle in degrees, bar size and steel, "T" for transverse bars.
        /// </summary>
        public string ResolveHookName(double angle, string sizeName, string material, bool isTransverse)
        {
            int degrees = (int)Math.Round(angle * 180.0 / Math.PI);
            return string.Format("{0}{1} - {2} {3}", isTransverse ? "T" : "", degrees, sizeName, material).Trim();
        }

        #endregion

        #region Family types

        /// <summary>
        /// The content generator's converter of the host document, made on first use.
        /// </summary>
        public RVTFamilyConverter GetConverter()
        {
            if (converter == null) converter = new RVTFamilyConverter(extension.Revit.CommandData(), true);
            return converter;
        }

        /// <summary>
        /// The family types that stand for the host's bar type and hook types (null for no hook).
        /// </summary>
        public void ConvertRebarTypes(RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            out REXFamilyType_RebarBarType barFamily, out REXFamilyType_RebarHook startHookFamily, out REXFamilyType_RebarHook endHookFamily)
        {
            barFamily = null;
            if (barType != null)
            {
                barFamily = new REXFamilyType_RebarBarType();
                barFamily.FamilyName = "Rebar Bar";
                barFamily.TypeName = barType.Name;
                barFamily.Element = barType;
            }
            startHookFamily = HookFamily(startHook);
            endHookFamily = HookFamily(endHook);
        }

        public void GetFamilyTypes(RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            out REXFamilyType_RebarBarType barFamily, out REXFamilyType_RebarHook startHookFamily, out REXFamilyType_RebarHook endHookFamily)
        {
            ConvertRebarTypes(barType, startHook, endHook, out barFamily, out startHookFamily, out endHookFamily);
        }

        private static REXFamilyType_RebarHook HookFamily(RebarHookType hook)
        {
            if (hook == null) return null;
            REXFamilyType_RebarHook family = new REXFamilyType_RebarHook();
            family.FamilyName = "Rebar Hook";
            family.TypeName = hook.Name;
            family.Element = hook;
            return family;
        }

        #endregion

        #region Creation

        /// <summary>
        /// The frame of the footing of the given index in the host (feet): the calculation works in
        /// the frame of the footing's section analysis (metres), turned and moved to where the
        /// footing stands.
        /// </summary>
        private Transform HostFrame(int index)
        {
            Transform frame = new Transform();
            REX.Common.Revit.Geometry.REXElement footing = elements.GetElementAnalysis(index);
            if (footing == null || footing.rvtTransform == null) return frame;
            frame.BasisX = footing.rvtTransform.BasisX;
            frame.BasisY = footing.rvtTransform.BasisY;
            frame.BasisZ = footing.rvtTransform.BasisZ;
            frame.Origin = footing.rvtTransform.Origin / 0.3048;
            return frame;
        }

        /// <summary>
        /// A point of the calculation (base units, metres) in the host's length unit (feet), in the
        /// footing's frame.
        /// </summary>
        private static XYZ Point(double[] p) { return new XYZ(p[0] / 0.3048, p[1] / 0.3048, p[2] / 0.3048); }

        /// <summary>
        /// Creates a rebar along the given curves (in the footing's frame) on each footing, placed
        /// in that footing's frame, and keeps them by the first one's id; -1 when none can be
        /// created (the message is kept).
        /// </summary>
        private int Create(RebarStyle style, RebarBarType barType, RebarHookType start, RebarHookType end, IList<Curve> curves, XYZ normal, int count, double spacing)
        {
            if (elements == null || elements.Count() == 0 || barType == null || curves.Count == 0)
            {
                errors.Add("A rebar could not be created: no footing, bar type or curve.");
                return -1;
            }
            List<Rebar> set = new List<Rebar>();
            for (int i = 0; i < elements.Count(); i++)
            {
                Transform frame = HostFrame(i);
                CurveArray array = new CurveArray();
                foreach (Curve c in curves) array.Append(c.get_Transformed(frame));
                try
                {
                    Rebar rebar = Document.Create.NewRebar(style, barType, start, end, elements.GetElement(i), frame.OfVector(normal ?? XYZ.BasisZ), array,
                        RebarHookOrientation.Left, RebarHookOrientation.Left, true, true);
                    if (count > 1) rebar.SetLayoutAsNumberWithSpacing(count, spacing, true, true, true);
                    set.Add(rebar);
                    if (counting) createdCount++;
                }
                catch (Exception e)
                {
                    errors.Add(e.Message);
                    set.Add(null);
                }
            }
            Rebar first = set.Find(r => r != null);
            if (first == null) return -1;
            int id = first.Id.IntegerValue;
            created[id] = set;
            return id;
        }

        private static IList<Curve> Straight(double[] start, double[] end)
        {
            return new List<Curve> { new Line(Point(start), Point(end), true) };
        }

        private static XYZ Normal(double[] start, double[] end)
        {
            XYZ d = Point(end) - Point(start);
            XYZ n = Math.Abs(d.Z) > 0.9 * d.GetLength() ? XYZ.BasisX : XYZ.BasisZ.CrossProduct(d);
            return n.GetLength() < 1e-9 ? XYZ.BasisZ : n.Normalize();
        }

        private static RebarHookType Hook(RebarHookType hook, BarDirection direction)
        {
            return hook;
        }

        public int CreateRebar(double[] start, double[] end, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            BarDirection startDirection, BarDirection endDirection)
        {
            return Create(RebarStyle.Standard, barType, Hook(startHook, startDirection), Hook(endHook, endDirection), Straight(start, end), Normal(start, end), 1, 0);
        }

        /// <summary>
        /// As CreateRebar, for a bar laid out at the given spacing (its layout offset): the
        /// distribution added to it afterwards (AddSegment) gives the length it is laid out over.
        /// </summary>
        public int CreateRebar(double[] start, double[] end, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            BarDirection startDirection, BarDirection endDirection, double offset)
        {
            int id = CreateRebar(start, end, barType, startHook, endHook, startDirection, endDirection);
            if (id >= 0 && offset > 0) spacings[id] = offset;
            return id;
        }

        public int CreateRebarFromShape(double[] start, double[] end, BarBendingShape shape, PolarSegment startHook, PolarSegment endHook,
            BarDirection startDirection, BarDirection endDirection, BarItem bar, object source)
        {
            return CreateRebar(start, end, GetBarType(shape), GetHookType(startHook, RebarStyle.Standard), GetHookType(endHook, RebarStyle.Standard), startDirection, endDirection);
        }

        public int CreateRebarFromShape(double[] start, double[] end, BarBendingShape shape, PolarSegment startHook, PolarSegment endHook,
            BarDirection startDirection, BarDirection endDirection, BarItem bar, double offset, object source)
        {
            return CreateRebar(start, end, GetBarType(shape), GetHookType(startHook, RebarStyle.Standard), GetHookType(endHook, RebarStyle.Standard), startDirection, endDirection, offset);
        }

        public bool CreateSingleRebar(double[] start, double[] end, int count, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            BarDirection startDirection, BarDirection endDirection)
        {
            return CreateRebar(start, end, barType, startHook, endHook, startDirection, endDirection) >= 0;
        }

        public bool CreateSingleRebarFromShape(double[] start, double[] end, int count, BarBendingShape shape, PolarSegment startHook, PolarSegment endHook,
            BarDirection startDirection, BarDirection endDirection, BarItem bar, object source)
        {
            return CreateSingleRebar(start, end, count, GetBarType(shape), GetHookType(startHook, RebarStyle.Standard), GetHookType(endHook, RebarStyle.Standard), startDirection, endDirection);
        }

        /// <summary>
        /// Creates a closed stirrup or tie: the rectangle from its corner at the origin to the
        /// opposite corner (origin + direction), in the plane normal to the reference axis, its sides
        /// along the plane's X and Y. The distribution added to it afterwards (AddSegment) lays it
        /// out along the reference axis at the pier stirrups' spacing.
        /// </summary>
        public int CreateStirrup(double[] origin, double[] direction, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            BarDirection startDirection, BarDirection endDirection, double[] referenceAxis)
        {
            XYZ o = Point(origin);
            XYZ n = referenceAxis != null ? new XYZ(referenceAxis[0], referenceAxis[1], referenceAxis[2]).Normalize() : XYZ.BasisZ;
            XYZ u = XYZ.BasisX - n * n.DotProduct(XYZ.BasisX);
            if (u.GetLength() < 1e-9) u = XYZ.BasisY - n * n.DotProduct(XYZ.BasisY);
            u = u.Normalize();
            XYZ v = n.CrossProduct(u);
            XYZ d = direction != null ? Point(direction) : XYZ.Zero;
            XYZ a = u * d.DotProduct(u), b = v * d.DotProduct(v);
            List<Curve> outline = new List<Curve>
            {
                new Line(o, o + a, true), new Line(o + a, o + a + b, true), new Line(o + a + b, o + b, true), new Line(o + b, o, true)
            };
            int id = Create(RebarStyle.StirrupTie, barType, startHook, endHook, outline, n, 1, 0);
            if (id < 0) return id;
            stirrups.Add(id);
            RexExtensions.FootingSpreadExtension2 host = extension as RexExtensions.FootingSpreadExtension2;
            if (host != null && host.GetData().Stirrups.SpacingValue > 0) spacings[id] = host.GetData().Stirrups.SpacingValue;
            return id;
        }

        public int CreateStirrupFromShape(double[] origin, double[] direction, BarBendingShape shape, PolarSegment startHook, PolarSegment endHook,
            BarDirection startDirection, BarDirection endDirection, BarItem bar, double[] referenceAxis, object source)
        {
            return CreateStirrup(origin, direction, GetBarType(shape), GetHookType(startHook, RebarStyle.StirrupTie), GetHookType(endHook, RebarStyle.StirrupTie), startDirection, endDirection, referenceAxis);
        }

        /// <summary>
        /// Adds a segment (straight, or an arc of the given radius) to a rebar created before: to a
        /// bar laid out at a spacing, the stretch it is distributed over (from the bar to the last
        /// bar: as many bars as the spacing fits, on the side of the bar's normal it runs to); to a
        /// stirrup without one, nothing (a single tie); to any other, a leg of its path.
        /// </summary>
        public bool AddSegment(int id, double[] start, double[] end, double radius)
        {
            List<Rebar> set;
            if (!created.TryGetValue(id, out set) || start == null || end == null) return false;
            double spacing;
            bool laidOut = spacings.TryGetValue(id, out spacing);
            if (!laidOut && stirrups.Contains(id)) return true;
            for (int i = 0; i < set.Count; i++)
            {
                Rebar rebar = set[i];
                if (rebar == null) continue;
                Transform frame = HostFrame(i);
                if (laidOut)
                {
                    XYZ span = frame.OfVector(Point(end) - Point(start));
                    int count = (int)Math.Floor(span.GetLength() * 0.3048 / spacing + 1e-9) + 1;
                    rebar.SetLayoutAsNumberWithSpacing(count, spacing / 0.3048, span.DotProduct(rebar.Normal) >= 0, true, true);
                }
                else
                    rebar.Curves.Add(new Line(frame.OfPoint(Point(start)), frame.OfPoint(Point(end)), true));
            }
            return true;
        }

        public bool AddShapeSegment(int id, double[] start, double[] end, double radius) { return AddSegment(id, start, end, radius); }
        public bool AddStirrupSegment(int id, double[] start, double[] end, double radius) { return AddSegment(id, start, end, radius); }
        public bool AddStirrupShapeSegment(int id, double[] start, double[] end, double radius) { return AddSegment(id, start, end, radius); }

        #endregion
    }
}
