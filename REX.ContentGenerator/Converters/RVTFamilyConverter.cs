// REX.ContentGenerator (the program's own content generator): the BIM-host side. RVTFamilyConverter finds
// in the host document, or creates there, the type that a family type stands for (a FamilySymbol of a
// section, a Material, a RebarBarType, a RebarHookType), reads a host type back into a family type, and
// places bars laid out by REXFamilyConverter. Family types hold metres; the host holds feet.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Common.Geometry;
using REX.ContentGenerator.Families;

namespace REX.ContentGenerator.Converters
{
    /// <summary>
    /// Converts between family types and the types of the BIM host's document.
    /// </summary>
    public class RVTFamilyConverter
    {
        /// <summary>Metres in a foot, the host's length unit.</summary>
        public const double FootInMetres = 0.3048;

        // Parameter names under which a created section type keeps what it stands for.
        internal const string ParamSectionDatabase = "REX Section Database";
        internal const string ParamSectionName = "REX Section Name";
        internal const string ParamSectionShape = "REX Section Shape";
        internal const string ParamTapered = "REX Tapered";
        internal const string ParamEndSuffix = " End";
        private static readonly string[] DimensionNames = { "b", "h", "d", "tw", "tf", "t", "b1", "b2", "h1", "h2", "tf1", "tf2", "l1", "l2",
            "P1_L", "P1_T", "P2_L", "P2_T", "P3_L", "P3_T", "P4_L", "P4_T" };

        private readonly ExternalCommandData m_commandData;
        private readonly Document m_document;

        /// <param name="commandData">The command's data; its active document is the one worked on.</param>
        /// <param name="useCache">Kept for the callers; the document is searched on each request.</param>
        public RVTFamilyConverter(ExternalCommandData commandData, bool useCache)
        {
            m_commandData = commandData;
            if (commandData != null && commandData.Application != null && commandData.Application.ActiveUIDocument != null)
                m_document = commandData.Application.ActiveUIDocument.Document;
            ContentMapper = new REXContentMapper(this);
            Settings = new RVTFamilyConverterSettings();
        }

        /// <summary>The settings of the converter.</summary>
        public RVTFamilyConverterSettings Settings { get; private set; }

        /// <summary>The document worked on.</summary>
        public Document Document { get { return m_document; } }

        /// <summary>The labels mapped to family types (filled by the callers, shown in the mapping dialog).</summary>
        public REXContentMapper ContentMapper { get; private set; }

        /// <summary>Makes the converter ready for a run (nothing is cached).</summary>
        public void InitGlobal() { }

        public void Close() { }

        #region Host type to family type

        /// <summary>
        /// The kind of section an element (a family instance or symbol) has: Section (001 spells it
        /// Structural_Beam) when its type is a section of the databases, Profile (001: Structural_Column)
        /// when it is parametric (has dimension parameters), else Other.
        /// </summary>
        public ECategoryType GetCertifiedCategoryOfElement(Element element)
        {
            FamilySymbol symbol = SymbolOf(element);
            if (symbol == null) return element is Material ? ECategoryType.Material : ECategoryType.Other;
            if (ReadDBSection(symbol) != null) return ECategoryType.Section;
            if (ReadParamSection(symbol) != null) return ECategoryType.Profile;
            return ECategoryType.Other;
        }

        /// <summary>
        /// The family type of a host element: of a material, a rebar bar type, a rebar hook type, or of the
        /// section of a family instance or symbol (Section: a database section only; Profile: a parametric
        /// one only; any other category: either). Null when the element has no such type.
        /// </summary>
        public REXFamilyType GetFamily(Element element, ECategoryType category)
        {
            if (element == null) return null;
            REXFamilyType ft = null;
            if (element is Material) ft = ReadMaterial((Material)element);
            else if (element is RebarBarType) ft = ReadRebarBarType((RebarBarType)element);
            else if (element is RebarHookType) ft = ReadRebarHookType((RebarHookType)element);
            else if (element is Rebar && ((Rebar)element).BarType != null) ft = ReadRebarBarType(((Rebar)element).BarType);
            else
            {
                if (category == ECategoryType.Material)
                {
                    Material m = MaterialOf(element);
                    return m == null ? null : GetFamily(m, category);
                }
                FamilySymbol symbol = SymbolOf(element);
                if (symbol == null) return null;
                if (category != ECategoryType.Profile) ft = ReadDBSection(symbol);
                if (ft == null && category != ECategoryType.Section && (category != ECategoryType.Profile || ReadDBSection(symbol) == null))
                    ft = ReadParamSection(symbol);
                if (ft != null)
                {
                    FamilyInstance instance = element as FamilyInstance;
                    if (instance != null)
                        ft.ElementType = instance.StructuralType == StructuralType.Column ? EElementType.Column : EElementType.Beam;
                    else if (symbol.Category != null && symbol.Category.Id.IntegerValue == (int)BuiltInCategory.OST_StructuralColumns)
                        ft.ElementType = EElementType.Column;
                }
            }
            if (ft != null) ft.Element = element;
            return ft;
        }

        private static FamilySymbol SymbolOf(Element element)
        {
            FamilyInstance instance = element as FamilyInstance;
            if (instance != null) return instance.Symbol;
            return element as FamilySymbol;
        }

        private Material MaterialOf(Element element)
        {
            foreach (Element e in new[] { element, SymbolOf(element) })
            {
                if (e == null) continue;
                Parameter p = e.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
                if (p != null && e.Document != null)
                {
                    Material m = e.Document.get_Element(p.AsElementId()) as Material;
                    if (m != null) return m;
                }
            }
            return null;
        }

        private REXFamilyType_DBSection ReadDBSection(FamilySymbol symbol)
        {
            string name = Text(symbol, ParamSectionName);
            string db = Text(symbol, ParamSectionDatabase);
            REXSectionDBDescription found = ContentDatabase.FindSections(null, db, string.IsNullOrEmpty(name) ? symbol.Name : name, true).FirstOrDefault();
            if (found == null) return null;
            REXFamilyType_DBSection ft = new REXFamilyType_DBSection();
            ft.Parameters = found;
            ft.Material = EMaterial.Steel;
            ft.FamilyName = symbol.Family != null ? symbol.Family.Name : REXFamilyConverter.SectionFamilyName(found);
            ft.TypeName = symbol.Name;
            found.Description.NAME_REVIT = symbol.Name;
            return ft;
        }

        private REXFamilyType_ParamSection ReadParamSection(FamilySymbol symbol)
        {
            REXSectionParamDescription d = new REXSectionParamDescription();
            bool any = false;
            foreach (string n in DimensionNames)
            {
                Parameter p = symbol.get_Parameter(n);
                if (p == null) continue;
                any = true;
                d.Dimensions.GetType().GetProperty(n).SetValue(d.Dimensions, p.AsDouble() * FootInMetres, null);
                Parameter pe = symbol.get_Parameter(n + ParamEndSuffix);
                d.DimensionsEnd.GetType().GetProperty(n).SetValue(d.DimensionsEnd, (pe ?? p).AsDouble() * FootInMetres, null);
            }
            if (!any) return null;
            string shape = Text(symbol, ParamSectionShape);
            ESectionType type;
            if (!Enum.TryParse(shape, out type))
                type = d.Dimensions.d > 0 ? (d.Dimensions.t > 0 ? ESectionType.Tube : ESectionType.Phi)
                     : d.Dimensions.tw > 0 ? ESectionType.T : d.Dimensions.t > 0 ? ESectionType.Box : ESectionType.RHS;
            d.SectionType = type;
            Parameter tapered = symbol.get_Parameter(ParamTapered);
            d.Tapered = tapered != null && tapered.AsInteger() != 0;
            REXFamilyType_ParamSection ft = new REXFamilyType_ParamSection();
            ft.Parameters = d;
            Material m = MaterialOf(symbol);
            ft.Material = m is MaterialConcrete ? EMaterial.Concrete : m is MaterialSteel ? EMaterial.Steel : EMaterial.Unknown;
            ft.FamilyName = symbol.Family != null ? symbol.Family.Name : string.Empty;
            ft.TypeName = symbol.Name;
            return ft;
        }

        private REXFamilyType_Material ReadMaterial(Material material)
        {
            REXMaterialDBDescription d = ContentDatabase.FindMaterials(null, null, material.Name, true).FirstOrDefault() ?? new REXMaterialDBDescription();
            d.Name = material.Name;
            if (material is MaterialConcrete) d.MaterialType = EMaterial.Concrete;
            else if (material is MaterialSteel && d.MaterialType == EMaterial.Unknown) d.MaterialType = EMaterial.Steel;
            REXMaterialCharacteristics c = d.Characteristics;
            MaterialStructural s = material as MaterialStructural;
            if (s != null)
            {
                if (s.PoissonModulusX > 0) c.NU = s.PoissonModulusX;
                if (s.ThermalExpansionCoefficientX > 0) c.LX = s.ThermalExpansionCoefficientX;
                if (s.UnitWeight > 0) c.RO = s.UnitWeight;
            }
            foreach (System.Reflection.PropertyInfo p in c)
            {
                Parameter hp = material.get_Parameter(p.Name);
                if (hp != null) p.SetValue(c, hp.AsDouble(), null);
            }
            return REXFamilyConverter.MaterialFamily(d, EElementType.Material);
        }

        private REXFamilyType_RebarBarType ReadRebarBarType(RebarBarType type)
        {
            REXRebarBarTypeDescription d = new REXRebarBarTypeDescription(Text(type, "REX Bar Database"));
            d.BarSize = Text(type, "REX Bar Size");
            d.Steel = Text(type, "REX Bar Steel");
            if (string.IsNullOrEmpty(d.BarSize)) d.BarSize = type.Name;
            d.BarDiameter = (type.BarDiameter > 0 ? type.BarDiameter : Number(type, BuiltInParameter.REBAR_BAR_DIAMETER)) * FootInMetres;
            d.StandardBendDiamBar = Number(type, BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER) * FootInMetres;
            d.StirrupBendDiamBar = Number(type, BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER) * FootInMetres;
            d.StandardBendDiamHook = Number(type, "REX Standard Hook Bend Diameter") * FootInMetres;
            d.StirrupBendDiamHook = Number(type, "REX Stirrup Hook Bend Diameter") * FootInMetres;
            d.BarHook.Angle90 = Number(type, "REX Hook 90") * FootInMetres;
            d.BarHook.Angle135 = Number(type, "REX Hook 135") * FootInMetres;
            d.BarHook.Angle180 = Number(type, "REX Hook 180") * FootInMetres;
            d.StirrupHook.Angle90 = Number(type, "REX Stirrup Hook 90") * FootInMetres;
            d.StirrupHook.Angle135 = Number(type, "REX Stirrup Hook 135") * FootInMetres;
            d.StirrupHook.Angle180 = Number(type, "REX Stirrup Hook 180") * FootInMetres;
            REXFamilyType_RebarBarType ft = new REXFamilyType_RebarBarType();
            ft.Parameters = d;
            ft.FamilyName = REXFamilyConverter.RebarFamilyName;
            ft.TypeName = type.Name;
            return ft;
        }

        private REXFamilyType_RebarHook ReadRebarHookType(RebarHookType type)
        {
            REXFamilyType_RebarHook ft = new REXFamilyType_RebarHook();
            double degrees = type.HookAngle * 180.0 / Math.PI;
            int[] angles = { 0, 90, 135, 180 };
            int nearest = angles.OrderBy(a => Math.Abs(a - degrees)).First();
            ft.Parameters.Angle = (EHookAngles)nearest;
            ft.Parameters.Stirrup = type.Style == RebarStyle.StirrupTie;
            ft.Parameters.Seismic = type.Name != null && type.Name.IndexOf("Seismic", StringComparison.OrdinalIgnoreCase) >= 0;
            ft.FamilyName = "Rebar Hook";
            ft.TypeName = type.Name;
            return ft;
        }

        #endregion

        #region Family type to host type

        /// <summary>
        /// The host type that a family type stands for: found in the document by its name, or created
        /// there with the family type's values. A section gives a FamilySymbol (structural column or
        /// framing), a material a Material, a rebar bar type a RebarBarType, a hook a RebarHookType.
        /// Null when the family type is of none of these kinds or there is no document.
        /// </summary>
        public Element GetElement(REXFamilyType family, ECategoryType category)
        {
            if (family == null || m_document == null) return null;
            Element e = null;
            if (family is REXFamilyType_Material) e = GetMaterial((REXFamilyType_Material)family);
            else if (family is REXFamilyType_DBSection) e = GetSectionSymbol(family, category, ((REXFamilyType_DBSection)family).Parameters, null);
            else if (family is REXFamilyType_ParamSection) e = GetSectionSymbol(family, category, null, ((REXFamilyType_ParamSection)family).Parameters);
            else if (family is REXFamilyType_RebarBarType) e = GetRebarBarType((REXFamilyType_RebarBarType)family);
            else if (family is REXFamilyType_RebarHook) e = GetRebarHookType((REXFamilyType_RebarHook)family);
            if (e != null) family.Element = e;
            return e;
        }

        private Material GetMaterial(REXFamilyType_Material family)
        {
            string name = !string.IsNullOrEmpty(family.TypeName) ? family.TypeName : family.Parameters.GetName();
            if (string.IsNullOrEmpty(name)) return null;
            Material m = m_document.Settings.Materials.get_Item(name);
            if (m != null) return m;
            EMaterial kind = family.Parameters.MaterialType != EMaterial.Unknown ? family.Parameters.MaterialType : family.Material;
            MaterialStructural s = kind == EMaterial.Concrete || kind == EMaterial.SteelConcrete ? (MaterialStructural)m_document.Settings.Materials.AddConcrete(name) : m_document.Settings.Materials.AddSteel(name);
            REXMaterialCharacteristics c = family.Parameters.Characteristics;
            s.PoissonModulusX = c.NU;
            s.ThermalExpansionCoefficientX = c.LX;
            s.UnitWeight = c.RO;
            foreach (System.Reflection.PropertyInfo p in c)
            {
                double v = (double)p.GetValue(c, null);
                if (v != 0.0) s.AddParameter(p.Name, v);
            }
            // the structural properties as the host holds them: built-in parameters by number, in its units (Pa x ft/m, N/m3 x (ft/m)^2)
            s.AddParameter((BuiltInParameter)(-1140300), c.E * FootInMetres);
            s.AddParameter((BuiltInParameter)(-1140303), c.NU);
            s.AddParameter((BuiltInParameter)(-1140306), c.KIRCHOFF * FootInMetres);
            s.AddParameter((BuiltInParameter)(-1140310), c.LX);
            s.AddParameter((BuiltInParameter)(-1140309), c.RO * FootInMetres * FootInMetres);
            s.AddParameter((BuiltInParameter)(kind == EMaterial.Concrete || kind == EMaterial.SteelConcrete ? -1140314 : -1140318), (c.RE != 0.0 ? c.RE : c.CS) * FootInMetres); // a concrete of the database gives its strength as CS
            return s;
        }

        private FamilySymbol GetSectionSymbol(REXFamilyType family, ECategoryType category, REXSectionDBDescription db, REXSectionParamDescription param)
        {
            string typeName = family.TypeName;
            if (string.IsNullOrEmpty(typeName)) typeName = db != null ? db.GetName() : REXFamilyConverter.ParamSectionTypeName(param);
            if (string.IsNullOrEmpty(typeName)) return null;
            string familyName = family.FamilyName;
            if (string.IsNullOrEmpty(familyName))
                familyName = db != null ? REXFamilyConverter.SectionFamilyName(db) : REXFamilyConverter.ParamSectionFamilyName(param.SectionType, family.Material);

            if (string.IsNullOrEmpty(family.TypeName)) family.TypeName = typeName;
            if (string.IsNullOrEmpty(family.FamilyName)) family.FamilyName = familyName;
            bool column = family.ElementType == EElementType.Column;
            BuiltInCategory bic = column ? BuiltInCategory.OST_StructuralColumns : BuiltInCategory.OST_StructuralFraming;

            Family fam = m_document.AllElements.OfType<Family>().FirstOrDefault(f => f.Name == familyName);
            if (fam != null)
            {
                FamilySymbol existing = fam.Symbols.Cast<FamilySymbol>().FirstOrDefault(s => s.Name == typeName);
                if (existing != null) return existing;
            }
            else
            {
                fam = m_document.AddElement(new Family { Name = familyName, Category = m_document.Settings.Categories.get_Item(bic) });
                if (family.Material == EMaterial.Steel || family.Material == EMaterial.Concrete)
                    fam.AddParameter(BuiltInParameter.FAMILY_STRUCT_MATERIAL_TYPE, (int)(family.Material == EMaterial.Steel ? StructuralMaterialType.Steel : StructuralMaterialType.Concrete));
            }

            FamilySymbol symbol = new FamilySymbol { Name = typeName, Category = fam.Category ?? m_document.Settings.Categories.get_Item(bic) };
            symbol.Family = fam;
            m_document.AddElement(symbol);
            REXSectionParamDimensions dims, dimsEnd;
            if (db != null)
            {
                symbol.AddParameter(ParamSectionDatabase, db.DBName ?? string.Empty);
                symbol.AddParameter(ParamSectionName, db.GetName());
                symbol.AddParameter(ParamSectionShape, db.SectionType.ToString());
                dims = dimsEnd = db.Dimensions.ToParam();
            }
            else
            {
                symbol.AddParameter(ParamSectionShape, param.SectionType.ToString());
                symbol.AddParameter(ParamTapered, param.Tapered ? 1 : 0);
                dims = param.Dimensions;
                dimsEnd = param.Tapered ? param.DimensionsEnd : param.Dimensions;
            }
            foreach (string n in DimensionNames)
            {
                double v = (double)dims.GetType().GetProperty(n).GetValue(dims, null);
                double ve = (double)dimsEnd.GetType().GetProperty(n).GetValue(dimsEnd, null);
                if (v == 0.0 && ve == 0.0) continue;
                symbol.AddParameter(n, v / FootInMetres);
                if (db == null && param.Tapered) symbol.AddParameter(n + ParamEndSuffix, ve / FootInMetres);
            }
            Material material = null;
            if (family.Material == EMaterial.Concrete || family.Material == EMaterial.Steel)
            {
                REXFamilyType_Material mft = (REXFamilyType_Material)new REXFamilyConverter().GetFamilyDefault(EElementType.Material, family.Material, ECategoryType.Material,
                    family.Material == EMaterial.Concrete ? ContentDatabase.FirstMaterialOfKind(EMaterial.Concrete)?.GetName() : ContentDatabase.FirstMaterialOfKind(EMaterial.Steel)?.GetName());
                material = GetMaterial(mft);
            }
            if (material != null) symbol.AddParameter(BuiltInParameter.MATERIAL_ID_PARAM, material.Id);
            return symbol;
        }

        private RebarBarType GetRebarBarType(REXFamilyType_RebarBarType family)
        {
            string name = !string.IsNullOrEmpty(family.TypeName) ? family.TypeName : family.Parameters.GetName();
            if (string.IsNullOrEmpty(name)) return null;
            RebarBarType existing = m_document.AllElements.OfType<RebarBarType>().FirstOrDefault(t => t.Name == name);
            if (existing != null) return existing;
            REXRebarBarTypeDescription d = family.Parameters;
            RebarBarType type = m_document.AddElement(new RebarBarType { Name = name, BarDiameter = d.BarDiameter / FootInMetres, Category = m_document.Settings.Categories.get_Item(BuiltInCategory.OST_Rebar) });
            type.AddParameter(BuiltInParameter.REBAR_BAR_DIAMETER, d.BarDiameter / FootInMetres);
            type.AddParameter(BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER, d.StandardBendDiamBar / FootInMetres);
            type.AddParameter(BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER, d.StirrupBendDiamBar / FootInMetres);
            type.AddParameter("REX Bar Database", d.DBName ?? string.Empty);
            type.AddParameter("REX Bar Size", d.BarSize ?? string.Empty);
            type.AddParameter("REX Bar Steel", d.Steel ?? string.Empty);
            type.AddParameter("REX Standard Hook Bend Diameter", d.StandardBendDiamHook / FootInMetres);
            type.AddParameter("REX Stirrup Hook Bend Diameter", d.StirrupBendDiamHook / FootInMetres);
            type.AddParameter("REX Hook 90", d.BarHook.Angle90 / FootInMetres);
            type.AddParameter("REX Hook 135", d.BarHook.Angle135 / FootInMetres);
            type.AddParameter("REX Hook 180", d.BarHook.Angle180 / FootInMetres);
            type.AddParameter("REX Stirrup Hook 90", d.StirrupHook.Angle90 / FootInMetres);
            type.AddParameter("REX Stirrup Hook 135", d.StirrupHook.Angle135 / FootInMetres);
            type.AddParameter("REX Stirrup Hook 180", d.StirrupHook.Angle180 / FootInMetres);
            // The hook lengths of the bar with the document's hook types.
            foreach (RebarHookType hook in m_document.AllElements.OfType<RebarHookType>())
                type.SetHookLength(hook.Id, HookLength(d, hook) / FootInMetres);
            return type;
        }

        private static double HookLength(REXRebarBarTypeDescription d, RebarHookType hook)
        {
            double degrees = hook.HookAngle * 180.0 / Math.PI;
            return (hook.Style == RebarStyle.StirrupTie ? d.StirrupHook : d.BarHook).ForAngle(degrees);
        }

        private RebarHookType GetRebarHookType(REXFamilyType_RebarHook family)
        {
            if (family.Parameters.Angle == EHookAngles.EHA_0) return null;
            RebarHookType element = family.Element as RebarHookType;
            if (element != null && element.Document == m_document) return element;
            string name = !string.IsNullOrEmpty(family.TypeName) ? family.TypeName : family.Parameters.GetName();
            RebarHookType existing = m_document.AllElements.OfType<RebarHookType>().FirstOrDefault(t => t.Name == name);
            if (existing != null) return existing;
            RebarHookType type = m_document.AddElement(new RebarHookType
            {
                Name = name,
                HookAngle = (int)family.Parameters.Angle * Math.PI / 180.0,
                Style = family.Parameters.Stirrup || family.Parameters.Seismic ? RebarStyle.StirrupTie : RebarStyle.Standard,
            });
            type.AddParameter(BuiltInParameter.REBAR_HOOK_ANGLE, type.HookAngle);
            // The bar types made by the converter learn their length with the new hook.
            foreach (RebarBarType bar in m_document.AllElements.OfType<RebarBarType>())
            {
                REXFamilyType_RebarBarType b = ReadRebarBarType(bar);
                if (b.Parameters.BarHook.Angle90 > 0 || b.Parameters.StirrupHook.Angle90 > 0)
                    bar.SetHookLength(type.Id, HookLength(b.Parameters, type) / FootInMetres);
            }
            return type;
        }

        #endregion

        #region Bars

        /// <summary>
        /// Places a bar laid out by REXFamilyConverter in a host element: its bar type and hook types are
        /// found or created, its path becomes lines (a circle arcs, a spiral lines along the helix) in feet.
        /// Null when the bar, its bar type or the host is missing.
        /// </summary>
        public Rebar CreateRebar(REXFamilyType_Rebar bar, Element host)
        {
            if (bar == null || bar.BarType == null || host == null || m_document == null) return null;
            RebarBarType barType = (bar.BarType.Element as RebarBarType) ?? GetRebarBarType(bar.BarType);
            if (barType == null) return null;
            RebarHookType start = bar.HookStart == null ? null : GetRebarHookType(bar.HookStart);
            RebarHookType end = bar.HookEnd == null ? null : GetRebarHookType(bar.HookEnd);
            XYZ normal = Feet(bar.Normal, false);
            CurveArray curves = new CurveArray();
            switch (bar.Path)
            {
                case ERebarPath.Polyline:
                    for (int i = 0; i + 1 < bar.Points.Count; i++)
                        curves.Append(new Line(Feet(bar.Points[i], true), Feet(bar.Points[i + 1], true), true));
                    break;
                case ERebarPath.Circle:
                {
                    double r = bar.Diameter / 2.0;
                    double angle = Math.Min(2 * Math.PI, bar.Length / r);
                    XYZ x = Axis(bar.Trans3D_Loc.BasisX), y = Axis(bar.Trans3D_Loc.BasisY);
                    double[] c = bar.Trans3D_Loc.Origin;
                    curves.Append(new Arc(Feet(new REXxyz(c[0], c[1], c[2]), true), r / FootInMetres, 0.0, angle, x, y));
                    break;
                }
                case ERebarPath.Spiral:
                {
                    double r = bar.Diameter / 2.0;
                    int perTurn = 16;
                    int n = Math.Max(1, (int)Math.Ceiling(bar.Height / bar.Pitch * perTurn));
                    double[] o = bar.Trans3D_Loc.Origin, bx = bar.Trans3D_Loc.BasisX, by = bar.Trans3D_Loc.BasisY, bz = bar.Trans3D_Loc.BasisZ;
                    Func<int, XYZ> at = k =>
                    {
                        double t = (double)k / n * bar.Height / bar.Pitch * 2 * Math.PI;
                        double z = (double)k / n * bar.Height, c = r * Math.Cos(t), s = r * Math.Sin(t);
                        return new XYZ((o[0] + c * bx[0] + s * by[0] + z * bz[0]) / FootInMetres,
                                       (o[1] + c * bx[1] + s * by[1] + z * bz[1]) / FootInMetres,
                                       (o[2] + c * bx[2] + s * by[2] + z * bz[2]) / FootInMetres);
                    };
                    for (int k = 0; k < n; k++) curves.Append(new Line(at(k), at(k + 1), true));
                    break;
                }
            }
            if (curves.IsEmpty) return null;
            RebarStyle style = bar.Stirrup ? RebarStyle.StirrupTie : RebarStyle.Standard;
            RebarHookOrientation so = bar.HookStart != null && bar.HookStart.Parameters.HookOrient == EHookOrient.Right ? RebarHookOrientation.Right : RebarHookOrientation.Left;
            RebarHookOrientation eo = bar.HookEnd != null && bar.HookEnd.Parameters.HookOrient == EHookOrient.Right ? RebarHookOrientation.Right : RebarHookOrientation.Left;
            Rebar rebar = m_document.Create.NewRebar(style, barType, start, end, host, normal, curves, so, eo, true, true);
            bar.Element = rebar;
            return rebar;
        }

        /// <summary>
        /// The centre line of a placed bar in metres, with the normal of its plane, the spacing of its set
        /// (gap, 0 for a single bar), the number of bars in the set and the direction of its first segment.
        /// </summary>
        public REX.ContentGenerator.Geometry.Contour_3D GetRebarContour(Rebar rebar, out REXxyz normal, out double gap, out int groupSize, out REXxyz axis)
        {
            REX.ContentGenerator.Geometry.Contour_3D contour = new REX.ContentGenerator.Geometry.Contour_3D();
            normal = new REXxyz(0, 0, 1);
            axis = new REXxyz(1, 0, 0);
            gap = 0.0;
            groupSize = 1;
            if (rebar == null) return contour;
            if (rebar.Normal != null) normal = new REXxyz(rebar.Normal.X, rebar.Normal.Y, rebar.Normal.Z);
            foreach (Curve c in rebar.Curves)
            {
                XYZ a = c.get_EndPoint(0), b = c.get_EndPoint(1);
                REXxyz pa = new REXxyz(a.X * FootInMetres, a.Y * FootInMetres, a.Z * FootInMetres);
                REXxyz pb = new REXxyz(b.X * FootInMetres, b.Y * FootInMetres, b.Z * FootInMetres);
                contour.Add(new ContourLine(pa, pb));
            }
            if (contour.ElemList.Count > 0)
            {
                List<REXxyz> pts = contour.GetPointList(true);
                REXxyz dir = pts.Count > 1 ? REXFamilyConverter.Unit(REXFamilyConverter.Sub(pts[1], pts[0])) : null;
                if (dir != null) axis = dir;
            }
            Parameter count = rebar.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS);
            if (count != null && count.AsInteger() > 0) groupSize = count.AsInteger();
            Parameter spacing = rebar.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING);
            if (spacing != null && groupSize > 1) gap = spacing.AsDouble() * FootInMetres;
            return contour;
        }

        private static XYZ Feet(REXxyz p, bool scale)
        {
            if (p == null) return new XYZ(0, 0, 1);
            double f = scale ? 1.0 / FootInMetres : 1.0;
            return new XYZ(p.x * f, p.y * f, p.z * f);
        }

        private static XYZ Axis(double[] v) { return new XYZ(v[0], v[1], v[2]); }

        #endregion

        private static string Text(Element e, string name)
        {
            Parameter p = e.get_Parameter(name);
            return p == null ? string.Empty : (p.AsString() ?? string.Empty);
        }

        private static double Number(Element e, string name)
        {
            Parameter p = e.get_Parameter(name);
            return p == null ? 0.0 : p.AsDouble();
        }

        private static double Number(Element e, BuiltInParameter builtIn)
        {
            Parameter p = e.get_Parameter(builtIn);
            return p == null ? 0.0 : p.AsDouble();
        }
    }

    /// <summary>The settings of the host-side converter.</summary>
    public class RVTFamilyConverterSettings
    {
        /// <summary>When true, the geometry of a family is analysed on a copy of it.</summary>
        public bool MakeCopy4GeomAnalyzing;

        /// <summary>When true, the analysis program's labels take part in the mapping.</summary>
        public bool Labels;

        /// <summary>When true, rebars are corrected after they are generated.</summary>
        public bool RebarPostGenerateCorrection;

        /// <summary>Returns the settings to their defaults.</summary>
        public void Clean()
        {
            MakeCopy4GeomAnalyzing = false;
            Labels = false;
            RebarPostGenerateCorrection = false;
        }
    }

    /// <summary>
    /// The mapping of host types that the databases do not know to database content, and of the
    /// analysis program's labels to family types, with the settings of its dialog.
    /// </summary>
    public class REXContentMapper
    {
        private readonly RVTFamilyConverter m_converter;

        /// <summary>Host type (by unique id) to the database section it was mapped to.</summary>
        private readonly Dictionary<string, string> m_sections = new Dictionary<string, string>();

        public REXContentMapper(RVTFamilyConverter converter)
        {
            m_converter = converter;
            DialogSettings = new REXContentMapperDialogSettings();
        }

        public REXContentMapperDialogSettings DialogSettings { get; private set; }

        /// <summary>The database-side converter whose settings (MultiSearch) the mapping follows.</summary>
        public REXFamilyConverter REXConverter { get; private set; }

        public void SetREXConverter(REXFamilyConverter converter) { REXConverter = converter; }

        /// <summary>The database section that a host type was mapped to, or null.</summary>
        public string GetMappedSection(Element element)
        {
            string name;
            return element != null && m_sections.TryGetValue(element.UniqueId, out name) ? name : null;
        }

        /// <summary>
        /// Maps the listed section types: a type that is certified already, or whose family or type name
        /// names a database section, is mapped; the others stay unmapped. No window is shown. True when
        /// every listed type is mapped; else, when CheckIfAllMappedBeforeLeave is set, NotAllMappedText is
        /// left in LastMessage.
        /// </summary>
        public bool LaunchMapDialog<TContext>(ref TContext context)
        {
            bool all = true;
            LastMessage = string.Empty;
            REXContentMapperPageSettings page = DialogSettings.SectionSettings;
            List<string> databases = page.AddMappedDatabases ? new List<string>(page.Databases) : new List<string>();
            bool allDatabases = page.AllowToAddDatabases || page.Databases.Count == 0 || REXConverter == null || REXConverter.Settings.MultiSearch;
            if (page.Visible)
                foreach (Element e in page.Elements)
                {
                    if (e == null) continue;
                    if (m_converter.GetCertifiedCategoryOfElement(e) != ECategoryType.Other) continue;
                    FamilySymbol s = e as FamilySymbol;
                    string[] names = s != null && s.Family != null ? new[] { s.Name, s.Family.Name + " " + s.Name } : new[] { e.Name };
                    REXSectionDBDescription found = null;
                    foreach (string n in names)
                    {
                        found = page.Databases.Select(db => ContentDatabase.FindSections(null, db, n, false).FirstOrDefault()).FirstOrDefault(f => f != null)
                            ?? (allDatabases ? ContentDatabase.FindSections(null, null, n, true).FirstOrDefault() : null);
                        if (found != null) break;
                    }
                    if (found != null)
                    {
                        m_sections[e.UniqueId] = found.GetName();
                        if (!databases.Contains(found.DBName)) databases.Add(found.DBName);
                    }
                    else all = false;
                }
            page.DatabasesResult = databases;
            if (!all && DialogSettings.CheckIfAllMappedBeforeLeave) LastMessage = DialogSettings.NotAllMappedText ?? string.Empty;
            return all;
        }

        /// <summary>The message of the last mapping, empty when it mapped everything.</summary>
        public string LastMessage { get; private set; }
    }

    /// <summary>The pages of the mapping dialog and how it closes.</summary>
    public class REXContentMapperDialogSettings
    {
        public REXContentMapperDialogSettings()
        {
            Mapper = new REXLabelMapper();
            SectionSettings = new REXContentMapperPageSettings();
            MaterialSettings = new REXContentMapperPageSettings();
            RebarTypeSettings = new REXContentMapperPageSettings();
            NotAllMappedText = string.Empty;
        }

        public REXLabelMapper Mapper { get; private set; }

        public REXContentMapperPageSettings SectionSettings { get; private set; }
        public REXContentMapperPageSettings MaterialSettings { get; private set; }
        public REXContentMapperPageSettings RebarTypeSettings { get; private set; }

        /// <summary>When true, the mapping is left only when every listed type is mapped.</summary>
        public bool CheckIfAllMappedBeforeLeave;

        /// <summary>The message shown when not every listed type is mapped.</summary>
        public string NotAllMappedText;

        /// <summary>Kept for the callers: whether the dialog shows its menu.</summary>
        public bool Menu;
    }

    /// <summary>One page of the mapping dialog: whether it shows, and the host types listed on it.</summary>
    public class REXContentMapperPageSettings
    {
        public REXContentMapperPageSettings()
        {
            Visible = true;
            Elements = new List<Element>();
            Databases = new List<string>();
            DatabasesResult = new List<string>();
            LabelCategoryName = string.Empty;
        }

        public bool Visible { get; set; }

        public List<Element> Elements { get; private set; }

        /// <summary>The name under which the page lists the labels.</summary>
        public string LabelCategoryName { get; set; }

        /// <summary>The databases searched first.</summary>
        public List<string> Databases { get; set; }

        /// <summary>When true, DatabasesResult starts from Databases.</summary>
        public bool AddMappedDatabases { get; set; }

        /// <summary>When true, the other databases are searched too.</summary>
        public bool AllowToAddDatabases { get; set; }

        /// <summary>When true, a type that maps to nothing gets a default section.</summary>
        public bool SetDefaultsForUnknown { get; set; }

        /// <summary>The databases of the sections mapped by the last mapping.</summary>
        public List<string> DatabasesResult { get; set; }
    }

    /// <summary>The labels offered for mapping, by name.</summary>
    public class REXLabelMapper
    {
        private readonly List<REXFamilyType_Label> m_labels = new List<REXFamilyType_Label>();

        public IList<REXFamilyType_Label> Labels { get { return m_labels.AsReadOnly(); } }

        /// <summary>Adds a label; one of the same name takes its place.</summary>
        public void AddLabel(REXFamilyType_Label label)
        {
            if (label == null) return;
            m_labels.RemoveAll(l => l.Parameters.Name == label.Parameters.Name);
            m_labels.Add(label);
        }
    }
}
