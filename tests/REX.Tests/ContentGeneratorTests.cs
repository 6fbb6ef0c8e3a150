/*
 * Tests that the content generator turns a module's request (a steel section, a parametric
 * concrete profile, a material, a rebar bar type with its hook) into elements of a fresh BIM host
 * document, and then reads each element back into a description that matches the request. Each
 * test builds its own empty document through the shared helper, so counts of created elements
 * start from zero. The library-side converter finds or fills in the description first; the
 * host-side converter then creates or finds the element, and reads it back. Two tests use only the
 * library side, against the detailing catalogues and the bolt database.
 */
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Geometry;
using Xunit;

namespace REX.Tests
{
    // REX.ContentGenerator: a module's request creates the family type in the BIM host; a host type reads
    // back into a description.
    public class ContentGeneratorTests
    {
        /// <summary>
        /// Builds a new application, an empty document named "model" and a UI application whose
        /// active UI document wraps it, so the host-side converter sees that document as current;
        /// the document comes back through the out parameter so that tests can inspect what was
        /// created.
        /// </summary>
        private static ExternalCommandData NewCommandData(out Document doc)
        {
            Application app = new Application();
            doc = new Document(app, "model", false);
            UIApplication ui = new UIApplication(app);
            ui.ActiveUIDocument = new UIDocument(doc);
            return new ExternalCommandData(ui);
        }

        [Fact]
        public void SectionRequestCreatesFamilySymbolAndReadsBack()
        {
            Document doc;
            ExternalCommandData cd = NewCommandData(out doc);
            REXFamilyConverter rex = new REXFamilyConverter();
            RVTFamilyConverter rvt = new RVTFamilyConverter(cd, false);

            // The module asks for "HEB 100" (016's TestFamilyConversion path).
            REXFamilyType_DBSection alias = (REXFamilyType_DBSection)rex.GetEmptyFamilyOfAlias(EElementType.Beam, "HE100B", ECategoryType.Section);
            Assert.Equal("EUROpro", alias.Parameters.DBName);
            // The alias lookup only names the database and the type; fetching by its description
            // fills in the dimensions, e.g. H 0.100 m and ES 0.010 m for HEB 100.
            REXFamilyType_DBSection section = (REXFamilyType_DBSection)rex.GetFamily(alias.Description, EElementType.Beam, EMaterial.Steel, ECategoryType.Section);
            Assert.Equal("HEB 100", section.TypeName);
            Assert.Equal(0.100, section.Parameters.Dimensions.H, 6);
            Assert.Equal(0.010, section.Parameters.Dimensions.ES, 6);

            FamilySymbol symbol = (FamilySymbol)rvt.GetElement(section, ECategoryType.Section);
            Assert.NotNull(symbol);
            Assert.Same(doc, symbol.Document);
            Assert.Equal("HEB 100", symbol.Name);
            Assert.Equal("EUROpro I", symbol.Family.Name);
            // The host stores lengths in feet, so the 0.100 m height is expected as 0.100 /
            // 0.3048, about 0.328.
            Assert.Equal(0.100 / 0.3048, symbol.get_Parameter("h").AsDouble(), 9);
            // A second request finds the same type instead of creating one.
            Assert.Same(symbol, rvt.GetElement(section, ECategoryType.Section));
            // Exactly one family symbol in a document that started empty shows the second request
            // above reused the type instead of creating another.
            Assert.Single(doc.AllElements.OfType<FamilySymbol>());

            FamilyInstance beam = doc.Create.NewFamilyInstance(new Line(new XYZ(0, 0, 0), new XYZ(10, 0, 0), true), symbol, null, StructuralType.Beam);
            // The beam is read back as a section because its symbol came from a section request.
            Assert.Equal(ECategoryType.Section, rvt.GetCertifiedCategoryOfElement(beam));
            Assert.Equal(StructuralMaterialType.Steel, beam.StructuralMaterialType); // of its family's structural material
            REXFamilyType_DBSection back = (REXFamilyType_DBSection)rvt.GetFamily(beam, ECategoryType.Section);
            Assert.Equal("HEB 100", back.Parameters.GetName());
            Assert.Equal("EUROpro", back.Parameters.DBName);
            Assert.Equal(EElementType.Beam, back.ElementType);
            // Asking for the same beam as a profile gives null rather than a converted
            // description, because the category must match the one the element reads back as.
            Assert.Null(rvt.GetFamily(beam, ECategoryType.Profile));
            // CompareTo returning 0 shows the round trip kept every compared value of the original
            // description.
            Assert.Equal(0, back.CompareTo(section));
        }

        [Fact]
        public void ParametricProfileRequestCreatesSymbolAndReadsBack()
        {
            Document doc;
            ExternalCommandData cd = NewCommandData(out doc);
            REXFamilyConverter rex = new REXFamilyConverter();
            RVTFamilyConverter rvt = new RVTFamilyConverter(cd, false);

            REXFamilyType_ParamSection profile = (REXFamilyType_ParamSection)rex.GetFamilyTemplate(EElementType.Column, EMaterial.Concrete, ECategoryType.Profile);
            profile.Parameters.SectionType = ESectionType.RHS;
            profile.Parameters.Dimensions.b = 0.3;
            profile.Parameters.Dimensions.h = 0.6;
            // The characteristics are derived from the dimensions only after this call: for b 0.3
            // m and h 0.6 m, area A = 0.3 × 0.6 = 0.18 m² and vz = h / 2 = 0.3 m.
            profile.Parameters.CalculataMainAxisAndCharacteristics();
            Assert.Equal(0.18, profile.Parameters.Characteristics.A, 9);
            Assert.Equal(0.3, profile.Parameters.Dimensions.vz, 9);

            FamilySymbol symbol = (FamilySymbol)rvt.GetElement(profile, ECategoryType.Profile);
            // The type name is the width and height in millimetres: 0.3 m and 0.6 m give "300 x
            // 600".
            Assert.Equal("300 x 600", symbol.Name);
            Assert.Equal("Concrete-Rectangular", symbol.Family.Name);
            Material concrete = (Material)doc.get_Element(symbol.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM).AsElementId());
            Assert.IsType<MaterialConcrete>(concrete);

            // Read back with the column category, the symbol still comes back as a parametric
            // section, and its certified category is profile.
            REXFamilyType_ParamSection back = (REXFamilyType_ParamSection)rvt.GetFamily(symbol, ECategoryType.Structural_Column);
            Assert.Equal(ESectionType.RHS, back.Parameters.SectionType);
            Assert.Equal(0.6, back.Parameters.Dimensions.h, 9);
            Assert.Equal(EMaterial.Concrete, back.Material);
            Assert.False(back.Parameters.Tapered);
            Assert.Equal(ECategoryType.Profile, rvt.GetCertifiedCategoryOfElement(symbol));

            // The outline is centred on the section's axes, so the first of the four corners lies
            // at x = -b / 2 = -0.15 m.
            Contour_Section outline = new Contour_Section(back.Parameters, true);
            List<REXxyz> points = outline.Shape[0].GetPointList(false);
            Assert.Equal(4, points.Count);
            Assert.Equal(-0.15, points[0].x, 9);
        }

        [Fact]
        public void MaterialRequestCreatesMaterialAndReadsBack()
        {
            Document doc;
            ExternalCommandData cd = NewCommandData(out doc);
            REXFamilyConverter rex = new REXFamilyConverter();
            RVTFamilyConverter rvt = new RVTFamilyConverter(cd, false);

            REXFamilyType_Material s355 = (REXFamilyType_Material)rex.GetFamilyDefault(EElementType.Material, EMaterial.Steel, ECategoryType.Material, "S355");
            // RE holds the yield strength in pascals: S355 gives 355 MPa, that is 3.55E+08.
            Assert.Equal(3.55E+08, s355.Parameters.Characteristics.RE, 0);
            Material m = (Material)rvt.GetElement(s355, ECategoryType.Material);
            Assert.IsType<MaterialSteel>(m);
            Assert.Equal("S355", m.Name);
            // The unit weight is the density times standard gravity: 7850 kg/m³ × 9.80665 m/s²,
            // about 76982 N/m³.
            Assert.Equal(7850 * 9.80665, ((MaterialSteel)m).UnitWeight, 6);
            Assert.Equal(2.1E+11 * 0.3048, m.get_Parameter((BuiltInParameter)(-1140300)).AsDouble(), 0); // Young's modulus where 016's send reads it, in the host's units

            // A name the database does not know takes the characteristics of the kind's first grade.
            REXFamilyType_Material custom = (REXFamilyType_Material)rex.GetFamilyDefault(EElementType.Material, EMaterial.Concrete, ECategoryType.Other, "Site mix");
            Assert.Equal("Site mix", custom.TypeName);
            Assert.Equal(EMaterial.Concrete, custom.Parameters.MaterialType);
            // The custom name carries the concrete kind through, so the host creates a concrete
            // material for it and not a steel one.
            Material cm = (Material)rvt.GetElement(custom, ECategoryType.Material);
            Assert.IsType<MaterialConcrete>(cm);

            REXFamilyType_Material back = (REXFamilyType_Material)rvt.GetFamily(cm, ECategoryType.Material);
            Assert.Equal("Site mix", back.Parameters.Name);
            Assert.Equal(EMaterial.Concrete, back.Material);
            // The modulus taken from the first concrete grade survives the trip through the host
            // material and back.
            Assert.Equal(custom.Parameters.Characteristics.E, back.Parameters.Characteristics.E, 0);
        }

        [Fact]
        public void RebarRequestCreatesBarAndHookTypesAndPlacesBar()
        {
            Document doc;
            ExternalCommandData cd = NewCommandData(out doc);
            REXFamilyConverter rex = new REXFamilyConverter();
            rex.Settings.DatabaseAccess = EDBAccess.IfNotExistsTryReadAndCreateInUserPath;
            RVTFamilyConverter rvt = new RVTFamilyConverter(cd, true);

            // 022/014's request: bar size and steel on a description of the regional bar database.
            REXRebarBarTypeDescription request = new REXRebarBarTypeDescription("EC");
            request.BarSize = "12";
            request.Steel = "B500B";
            // For bar size 12 the diameter is 0.012 m and the 90° hook length is 0.144 m, twelve
            // diameters.
            REXFamilyType_RebarBarType bar = (REXFamilyType_RebarBarType)rex.GetFamily(request, EElementType.Rebar, EMaterial.Steel, ECategoryType.Model);
            Assert.Equal(0.012, bar.Parameters.BarDiameter, 9);
            Assert.Equal(0.144, bar.Parameters.BarHook.Angle90, 9);
            // A size missing from the regional table gives null rather than an exception.
            Assert.Null(rex.GetFamily(new REXRebarBarTypeDescription("EC") { BarSize = "13" }, EElementType.Rebar, EMaterial.Steel, ECategoryType.Model));

            REXFamilyType_RebarHook hook = new REXFamilyType_RebarHook();
            hook.Parameters.Angle = EHookAngles.EHA_135;
            hook.Parameters.Stirrup = true;
            // A 135° stirrup hook whose hook length on the 12 mm bar type is expected below as
            // 0.12 m, ten diameters, in feet.
            RebarHookType hookType = (RebarHookType)rvt.GetElement(hook, ECategoryType.CT_REBARHOOK);
            RebarBarType barType = (RebarBarType)rvt.GetElement(bar, ECategoryType.RebarBarType);
            // The host type's name joins the bar size and the steel grade, separated by a space.
            Assert.Equal("12 B500B", barType.Name);
            Assert.Equal(0.012 / 0.3048, barType.BarDiameter, 9);
            Assert.Equal(0.12 / 0.3048, barType.GetHookLength(hookType.Id), 9);

            REXFamilyType_RebarBarType barBack = (REXFamilyType_RebarBarType)rvt.GetFamily(barType, ECategoryType.CT_REBAR);
            Assert.Equal("12", barBack.Parameters.BarSize);
            Assert.Equal("B500B", barBack.Parameters.Steel);
            Assert.Equal(0.012, barBack.Parameters.BarDiameter, 9);
            REXFamilyType_RebarHook hookBack = (REXFamilyType_RebarHook)rvt.GetFamily(hookType, ECategoryType.CT_REBARHOOK);
            Assert.Equal(EHookAngles.EHA_135, hookBack.Parameters.Angle);
            Assert.True(hookBack.Parameters.Stirrup);

            // A closed stirrup laid out by the database side and placed in a host.
            Wall host = doc.Create.NewWall(new Line(new XYZ(0, 0, 0), new XYZ(10, 0, 0), true), doc.Create.NewLevel(0), true);
            // The loop repeats its first point at the end, so it is closed: five points describe
            // four 0.3 by 0.5 m sides.
            List<REXxyz> loop = new List<REXxyz> { new REXxyz(0, 0, 0), new REXxyz(0.3, 0, 0), new REXxyz(0.3, 0.5, 0), new REXxyz(0, 0.5, 0), new REXxyz(0, 0, 0) };
            // With the normal pointing down -Z the layout comes back inversed; the shape code C04
            // and dimension B = 0.5 m, the longer side, are chosen from the loop.
            REXFamilyType_Rebar placed = rex.GetRebar(loop, new REXxyz(0, 0, -1), barBack, true, hookBack, new REXFamilyType_RebarHook(hookBack), "EC");
            Assert.True(placed.Inversed);
            Assert.Equal("C04", placed.Shape.Parameters.Code);
            Assert.Equal(0.5, placed.Shape.Parameters.Dimensions.B, 9);
            Rebar rebar = rvt.CreateRebar(placed, host);
            Assert.Same(barType, rebar.BarType);
            Assert.Same(hookType, rebar.StartHook);
            // The five closed-loop points become four curves, one per side.
            Assert.Equal(4, rebar.Curves.Count);
            REXxyz normal, axis; double gap; int count;
            Contour_3D centreLine = rvt.GetRebarContour(rebar, out normal, out gap, out count, out axis);
            // The centre line read back is closed again with five points; the second one lies at x
            // = 0.3, the loop's far corner on X.
            Assert.Equal(5, centreLine.GetPointList(true).Count);
            Assert.Equal(0.3, centreLine.GetPointList(true)[1].x, 9);
        }

        [Fact]
        public void DetailingDrawingsCatalogueNamesFindSectionAndMaterial()
        {
            // 015 asks as the steel drawing's catalogues name them: "HEA" sized 200 in "EUROpro", S235 in "RmatEURO".
            REXFamilyConverter rex = new REXFamilyConverter();
            rex.Settings.MultiSearch = false;
            REXSectionDBDescription section = new REXSectionDBDescription("EUROpro");
            section.Description.NAME = "HEA";
            section.Description.DIM1 = 200;
            // The name "HEA" and DIM1 200 together must resolve to the single catalogue type "HEA
            // 200".
            REXFamilyType_DBSection found = (REXFamilyType_DBSection)rex.GetFamily(section, EElementType.Column, EMaterial.DIMENSIONED, ECategoryType.GEOMETRIC);
            Assert.Equal("HEA 200", found.TypeName);
            Assert.Equal("EUROpro", found.Parameters.DBName);
            REXMaterialDBDescription material = new REXMaterialDBDescription("RmatEURO");
            material.Description.NAME = "S235";
            REXFamilyType_Material steel = (REXFamilyType_Material)rex.GetFamily(material, EElementType.Beam, EMaterial.DIMENSIONED, ECategoryType.MATERIAL);
            // The material is found by its catalogue name alone; its yield strength is 235 MPa.
            Assert.Equal(235e6, steel.Parameters.Characteristics.RE, 0);
        }

        [Fact]
        public void BoltsComeFromTheBoltDatabase()
        {
            REXFamilyConverter rex = new REXFamilyConverter();
            // An empty first argument asks for every entry; the HOLE category lists bolt sizes
            // with their diameters in metres, such as M20 at 0.020.
            List<REXFamilyType> bolts = rex.GetFamilies("", ECategoryType.HOLE);
            Assert.Contains(bolts.Cast<REXFamilyType_Bolt>(), b => b.Parameters.Symbol == "M20" && b.Parameters.Diameter == 0.020);
            // The BOLT category lists the strength classes, such as 8.8, rather than sizes.
            List<REXFamilyType> classes = rex.GetFamilies("", ECategoryType.BOLT);
            Assert.Contains(classes.Cast<REXFamilyType_BoltClass>(), b => b.Parameters.Symbol == "8.8");
        }
    }
}
