using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using RobotOM;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // 010, column reinforcement, started as its host starts it (stubs/Host): the main form
    // is answered OK by the Host's auto-OK, then the host model is read back.
    public class ColumnReinforcementTests
    {
        // in the BIM host: on the selected concrete column its main form opens, with its
        // mounting-parts page since the model holds a mounting-part family; OK creates the column's
        // Rebar elements, hosted by the column, and no mounting part while none is chosen on that page.
        [Fact]
        public void ColumnInTheBimHostGetsItsRebars()
        {
            UIApplication ui = BimHost.Load(Sample("building.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance column = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "C1");
            string message = "";

            Result result = BimHost.Execute(new REX.DReinfColumn.DirectRevitAccess(), ui, ref message);

            Assert.Equal(Result.Succeeded, result);
            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Assert.NotEmpty(rebars);
            Assert.All(rebars, r => Assert.Same(column, r.Host));
            Assert.DoesNotContain(doc.AllElements.OfType<FamilyInstance>(), e => e.Symbol.Family.Name == "Anchor-Plates");
        }

        // automation: a program that scripts the BIM host takes the module's API and executes it on
        // the selected column with a template file (saved from the module first): the column gets its
        // rebars, the error list is empty; a file that is no template, or a column not of concrete, gives
        // the error list and no rebar.
        [Fact]
        public void AutomationGivesTheColumnItsRebarsFromATemplate()
        {
            UIApplication ui = BimHost.Load(Sample("building.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance column = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "C1");
            string template = Path.Combine(Path.GetTempPath(), "column-" + Guid.NewGuid().ToString("N") + ".rex");
            string other = Path.GetTempFileName();
            File.WriteAllText(other, "no template");

            List<string> errors = BimHost.ExecuteApi(new REX.DReinfColumn.Application(), ui, template);

            Assert.Empty(errors);
            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Assert.NotEmpty(rebars);
            Assert.All(rebars, r => Assert.Same(column, r.Host));
            // the template saved as the user saves one: the stirrup at the document's 50 mm cover (feet)
            Assert.Equal(0.656 - 0.164 - 0.0394 / 2, rebars.Last().Curves.Cast<Curve>().Max(c => c.GetEndPoint(0).X), 3);
            Assert.NotEmpty(BimHost.ExecuteApi(new REX.DReinfColumn.Application(), ui, other));
            Assert.Equal(rebars.Length, doc.AllElements.OfType<Rebar>().Count());
            // a column that is not of concrete (its family's material steel) is refused, as the BIM host's start refuses it
            column.Symbol.Family.get_Parameter(BuiltInParameter.FAMILY_STRUCT_MATERIAL_TYPE).Set((int)StructuralMaterialType.Steel);
            Assert.NotEmpty(BimHost.ExecuteApi(new REX.DReinfColumn.Application(), ui, template));
            File.Delete(template);
            File.Delete(other);
        }

        // in the detailing host, its section-drawing command: the main form opens on the column's
        // defaults (40x60 cm); OK draws the section and the side view, the bars and the stirrup with
        // their distributions (the stirrups' zone with its count and spacing) and descriptions (the
        // section's moved with it), its dimensions, and the column element.
        [Fact]
        public void ColumnInTheDetailingHostIsDrawnWithItsBars()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("column-drawing.model"));
            REXContext context = DetailingStart.Context(h, "SOLRADEXCreate");

            DetailingStart.Start(typeof(REX.DReinfColumn.Application), context);

            List<string> kinds = h.Database.Entities.SelectMany(e => e.Data.AttributeKeys).ToList();
            Assert.Equal(2, kinds.Count(k => k == "BAR"));
            Assert.Contains("STIRRUPRECTANGULAR", kinds);
            Assert.Contains("DISTRPTFREEBAR", kinds);
            Assert.Contains("RBCR_ATT_COLUMN", kinds);
            Autodesk.SOLRADEX.StandIn.DrawingEntity section = h.Database.Entities.First(e => e.Kind == "AcDbPolyline");
            Assert.Equal(40, section.Points.Max(p => p[0]) - section.Points.Min(p => p[0]), 6);
            Assert.Equal(60, section.Points.Max(p => p[1]) - section.Points.Min(p => p[1]), 6);
            // the stirrup lies on the section's outline where the section was moved to (below the side view)
            Autodesk.SOLRADEX.StandIn.ValueBag stirrup = h.Database.Entities.First(e => e.Data.AttributeKeys.Contains("STIRRUPRECTANGULAR")).Data.Attribute("STIRRUPRECTANGULAR");
            Assert.Equal(section.Points.Min(p => p[1]), Enumerable.Range(0, stirrup.Count("POINTS")).Min(j => ((double[])stirrup.Get("POINTS", j))[1]), 6);
            // the stirrups' distribution holds its zone (bars, spacing) and the section's dimension its 60 cm, in the drawing's cm
            Autodesk.SOLRADEX.StandIn.ValueBag zone = h.Database.Entities.First(e => e.Data.AttributeKeys.Contains("DISTRLINEARZONE")).Data.Attribute("DISTRLINEARZONE").Get<Autodesk.SOLRADEX.StandIn.DataBag>("ZONE").Attribute("ZONE");
            Assert.Equal(new[] { 25, 12.667 }, new[] { zone.Get<int>("NBAR"), Math.Round(zone.Get<double>("SPACE"), 3) });
            Assert.Equal(60, ((double[])h.Database.Entities.First(e => e.Data.AttributeKeys.Contains("DIMENSION")).Data.Attribute("DIMENSION").Get("VECTOR"))[1], 6);
        }

        // its shape-layout 3D command (SOLRADEXCreate3dShape): the column's bar and its stirrup as
        // shapes of the 3D reinforcement model, both ordinary reinforcement (the stirrup was prestress)
        [Fact]
        public void ColumnInTheDetailingHostGetsIts3dShapes()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("column-drawing.model"));

            DetailingStart.Start(typeof(REX.DReinfColumn.Application), DetailingStart.Context(h, "SOLRADEXCreate3dShape"));

            List<RO3dDataLib.IRO3dReBar> bars = new List<RO3dDataLib.IRO3dReBar>();
            BeamReinforcementTests.Collect(h.Database.Settings.Attribute("RO3D").Get("MANAGER"), bars, new HashSet<object>());
            Assert.Equal(2, bars.Count);
            Assert.All(bars, b => Assert.Equal(RO3dDataLib.EROBarType.eBarTypeReinforcement, b.BarType));
        }

        // its shape layout's grouping of the secondary bars (the analysis program's own): a bar
        // without zones that is congruent with a zoned bar is placed as a single bar, not with the
        // zoned bars, whose zones it does not have.
        [Fact]
        public void AnUnzonedSecondaryBarIsNotGroupedWithAZonedOne()
        {
            System.Collections.IList bars;
            List<System.Collections.IList> groups = GroupedSecondaryBars(out bars, new object[] { 3.0, 0.2, 0.0, 0.0, 1, 0.0 }, new object[0]); // the first bar's zone, the second's: none

            Assert.Equal(new[] { bars[0] }, groups[0].Cast<object>());
            Assert.Equal(new[] { bars[1] }, groups[1].Cast<object>());
        }

        // the same grouping where the zone list is shorter than the bar list and holds an empty
        // layout: a bar with no zone layout at all is not among the zoned bars (group 0, each placed
        // with its own zone layout, which it lacks), but grouped with the bars without zones.
        [Fact]
        public void ASecondaryBarWithoutAZoneLayoutIsNotPlacedAsZoned()
        {
            System.Collections.IList bars;
            List<System.Collections.IList> groups = GroupedSecondaryBars(out bars, new object[0]); // the first bar's: empty; the second bar has none

            Assert.Empty(groups[0]);
            Assert.Equal(new[] { bars[0], bars[1] }, groups.Skip(1).SelectMany(g => g.Cast<object>()));
        }

        /// <summary>The shape layout's grouping of two congruent secondary bars, given the zone layouts (each its constructor's arguments) of the first bars.</summary>
        private static List<System.Collections.IList> GroupedSecondaryBars(out System.Collections.IList bars, params object[][] zoneLayouts)
        {
            System.Reflection.Assembly rex = typeof(REX.DReinfColumn.Application).Assembly;
            System.Reflection.BindingFlags inner = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;
            Type placerType = rex.GetType("RebarPlacement.RebarLayoutPlacer", true), barType = rex.GetType("RebarBars.RebarBar", true), zoneType = rex.GetType("App.Zoning.ZoneLayout", true);
            object placer = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(placerType);
            object data = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(rex.GetType("ReinforcedColumn.ColumnReinforcementData", true));
            object secondary = Activator.CreateInstance(rex.GetType("ReinforcedColumn.ColumnReinforcementData+ReinforcementSet", true));
            data.GetType().GetField("SecondaryReinf").SetValue(data, secondary);
            placerType.GetField("data", inner).SetValue(placer, data);
            bars = (System.Collections.IList)secondary.GetType().GetMethod("Bars").Invoke(secondary, null);
            System.Collections.IList zones = (System.Collections.IList)secondary.GetType().GetMethod("BarZones").Invoke(secondary, null);
            for (int i = 0; i < 2; i++)
            {
                object bar = Activator.CreateInstance(barType);
                object pattern = barType.GetMethod("GetShapeData").Invoke(bar, null);
                pattern.GetType().GetField("Points").SetValue(pattern, new double[] { 0.1, 0.1, 0, 0.1, 0.1, 3 });
                barType.GetMethod("SetShapeData").Invoke(bar, new[] { pattern });
                bars.Add(bar);
            }
            foreach (object[] layout in zoneLayouts)
                zones.Add(Activator.CreateInstance(zoneType, layout));

            object[] args = new object[2];
            Assert.True((bool)placerType.GetMethod("GroupCongruentBars", inner).Invoke(placer, args));
            return ((System.Collections.IEnumerable)args[0]).Cast<System.Collections.IList>().ToList();
        }

        // in the analysis program, a ring section (the geometry page's circular hollow: its diameter
        // and its number of parts) written back to the RC column: the number of parts goes into the
        // section's polygon count, from which the column's section is read back, and the column's
        // wall thickness is left as it was, not set to that count.
        [Fact]
        public void ARingSectionWrittenToTheColumnLeavesItsWallThickness()
        {
            System.Reflection.Assembly rex = typeof(REX.DReinfColumn.Application).Assembly;
            object calculation = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(rex.GetType("ColumnReinforcement.Calculation.ColumnReinforcementExtension", true));
            object data = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(rex.GetType("ReinforcedColumn.ColumnReinforcementData", true));
            REX.DReinfColumn.DataGeometry geometry = new REX.DReinfColumn.DataGeometry { SectType = (int)REX.Common.Geometry.REXSectionType.RingSection, Rad = 0.25, BarCount = 8, Height = 3 };
            data.GetType().GetField("Geometry").SetValue(data, geometry);
            data.GetType().GetField("IdentData").SetValue(data, new REX.DReinfColumn.DataIdent { Count = 1 });
            calculation.GetType().GetField("extensionData", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(calculation, data);
            object handler = Activator.CreateInstance(rex.GetType("BaseControls.ColumnReinforcementExtension", true), System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic, null, new[] { calculation }, null);
            IRConcrColumn column = new bcl.RCColumnClass("C1", 1);
            column.Geometry.set_Dim(IRConcrColumnDimensionType.I_CD_CC_THICKNESS, 0.1);

            handler.GetType().GetMethod("WriteGeometryToColumn", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(handler, new object[] { column });

            Assert.Equal(0.5, column.Geometry.get_Dim(IRConcrColumnDimensionType.I_CD_CC_DIAM), 6);
            Assert.Equal(8, column.Geometry.get_Dim(IRConcrColumnDimensionType.I_RC_CCDT_N_POLYGON), 6);
            Assert.Equal(0.1, column.Geometry.get_Dim(IRConcrColumnDimensionType.I_CD_CC_THICKNESS), 6);
        }

        // its formwork command (SOLRADEXFormwork): the column's outline without bars, so with no
        // bar table; the layers are still arranged: the section moved to just below the side view.
        [Fact]
        public void ColumnFormworkInTheDetailingHostIsArrangedWithoutATable()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("column-drawing.model"));

            DetailingStart.Start(typeof(REX.DReinfColumn.Application), DetailingStart.Context(h, "SOLRADEXFormwork"));

            Assert.DoesNotContain(h.Database.Entities.SelectMany(e => e.Data.AttributeKeys), k => k == "BAR" || k == "TABLE");
            List<Autodesk.SOLRADEX.StandIn.DrawingEntity> outlines = h.Database.Entities.Where(e => e.Kind == "AcDbPolyline").ToList();
            Assert.InRange(outlines[1].Points.Min(p => p[1]) - outlines[0].Points.Max(p => p[1]), 0.0, 5.0);
        }

        // A turn about Z by a whole-number angle (0, queued as an int) leaves the point where it is.
        [Fact]
        public void AWholeNumberAngleTurnsThePoints()
        {
            System.Collections.Queue toDo = new System.Collections.Queue();
            toDo.Enqueue(SOLRADEX.RbcrCommon.Types.ERbcrAxis.Z);
            toDo.Enqueue(0);
            SOLRADEX.RbcrCommon.Types.RbcrPointArray points = new SOLRADEX.RbcrCommon.Types.RbcrPointArray();
            points.Add(new SOLRADEX.RbcrCommon.Types.RbcrPoint(1, 2, 0));
            SOLRADEX.RbcrCommon.Types.RbcrPointArray turned;
            Assert.True(SOLRADEX.RbcrCommon.Main.RbcrGeom.Transform(toDo, points, out turned));
            Assert.Equal(1, turned[0].X, 6);
            Assert.Equal(2, turned[0].Y, 6);
        }

        // in the analysis program: on the RC column open in its RC column module (40x40 cm, its
        // steels and bar standard) the main form opens; OK writes the bars into the column: the four
        // corner bars and the stirrups, of the standard's diameters, placed in the section.
        [Fact]
        public void RcColumnInTheAnalysisProgramGetsItsBars()
        {
            AnalysisHost.Load(Sample("rccolumn.model"));
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            IRConcrColumn column = (IRConcrColumn)((IRobotProjectComponent)components.Get(IRobotProjectComponentType.I_PCT_RCCOLUMN, components.StdLevelName).Get(1)).Data;

            AutoOk.Arm();
            Assert.True(new REX.DReinfColumn.ExtensionModule().Run());

            var bars = column.Reinforcement.Bars.Cast<butl.RCReinforcingBar>().ToArray();
            Assert.Equal(4, bars.Count(b => b.Type == butl.IRCBarType.I_RCBT_LONGITUDINAL));
            Assert.NotEmpty(bars.Where(b => b.Type == butl.IRCBarType.I_RCBT_TRANSVERSAL));
            Assert.All(bars, b => Assert.Contains(Math.Round(b.Diameter * 1000, 6), new[] { 8.0, 10, 12, 16, 20, 25 }));
            Assert.All(bars, b => Assert.InRange(b.Position.Y, 0.0, 0.4)); // in the section, from its corner
            Assert.All(bars, b => Assert.InRange(b.Position.Z, 0.0, 0.4));
            // a corner bar runs the column's 3 m and on; a stirrup goes round inside the 40x40 cm section
            Assert.All(bars.Where(b => b.Type == butl.IRCBarType.I_RCBT_LONGITUDINAL), b => Assert.InRange(b.Shape.Length, 3.0, 4.0));
            Assert.All(bars.Where(b => b.Type == butl.IRCBarType.I_RCBT_TRANSVERSAL), b => Assert.InRange(b.Shape.Length, 1.0, 1.6));
        }

        // the analysis program's bars converted to bar elements, one per position: each element's
        // placement has its own position as origin, and the bar's own placement is left as it was.
        [Fact]
        public void ABarOfTwoPositionsGivesTwoElementsEachAtItsPosition()
        {
            System.Reflection.Assembly rex = typeof(REX.DReinfColumn.Application).Assembly;
            Type shapeType = rex.GetType("RebarShapeLoad.RebarShape2", true), pointType = rex.GetType("RobotGeometry.RobotPoint", true);
            object bar = Activator.CreateInstance(shapeType, true);
            foreach (string hook in new[] { "StartHook", "EndHook" })
            {
                object end = shapeType.GetField(hook).GetValue(bar);
                end.GetType().GetMethod("SetOrientation", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(end, new[] { Activator.CreateInstance(pointType, 0.0, 0.0, 1.0) });
            }
            System.Collections.IList positions = (System.Collections.IList)shapeType.GetField("Positions").GetValue(bar);
            for (int i = 0; i < 2; i++)
            {
                positions.Add(Activator.CreateInstance(pointType, 0.1 * (i + 1), 0.2, 0.0));
                System.Collections.IList points = (System.Collections.IList)Activator.CreateInstance(typeof(List<>).MakeGenericType(pointType));
                points.Add(Activator.CreateInstance(pointType, 0.0, 0.0, 0.0));
                points.Add(Activator.CreateInstance(pointType, 0.0, 0.0, 3.0));
                shapeType.GetMethod("SetPointGroup").Invoke(bar, new object[] { i, points });
            }
            object converter = Activator.CreateInstance(rex.GetType("RebarConversion.RebarConverter", true), REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ISO, new REX.Common.Robot.RobotReinfSettings(), new REX.Common.Geometry.TransformDbl());

            System.Collections.IList elements = (System.Collections.IList)converter.GetType().GetMethod("ConvertToBarElements").Invoke(converter, new[] { bar });

            Assert.Equal(new[] { 0.1, 0.2 }, elements.Cast<object>().Select(e => Math.Round(((REX.Common.Geometry.TransformDbl)e.GetType().GetField("Placement").GetValue(e)).Origin[0], 6)));
            Assert.Equal(new double[] { 0, 0, 0 }, ((REX.Common.Geometry.TransformDbl)shapeType.GetField("ShapeTransform").GetValue(bar)).Origin);
        }

        // a column of more than 1000 elements (the count field's own limit): its geometry page loads
        // with the count as it is, so the main form opens and OK writes the bars; the count is kept.
        [Fact]
        public void RcColumnOfMoreThanAThousandElementsGetsItsBars()
        {
            AnalysisHost.Load(Sample("rccolumn.model"));
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            IRConcrColumn column = (IRConcrColumn)((IRobotProjectComponent)components.Get(IRobotProjectComponentType.I_PCT_RCCOLUMN, components.StdLevelName).Get(1)).Data;
            column.NumberOfElements = 1500;

            AutoOk.Arm();
            Assert.True(new REX.DReinfColumn.ExtensionModule().Run());

            Assert.NotEmpty(column.Reinforcement.Bars.Cast<butl.RCReinforcingBar>());
            Assert.Equal(1500, column.NumberOfElements);
        }

        // the BIM host's element analysis (017), as the column module's selection reads elements: a
        // rectangular opening in a floor gives its opening, as one in a wall does.
        [Fact]
        public void AnOpeningInAFloorIsAnalysed()
        {
            UIApplication ui = BimHost.Load(Sample("building.model"));
            Floor floor = ui.ActiveUIDocument.Document.AllElements.OfType<Floor>().First();
            Opening opening = new Opening { Host = floor, BoundaryRect = new List<XYZ> { new XYZ(1, 1, 11.48), new XYZ(3, 2, 11.48) } };

            Assert.NotNull(new REX.Common.Revit.Geometry.REXAnalyseElement(new ExternalCommandData(ui)).GetElem(opening));
        }

        // the BIM host's extension parameters (010): a category that a QueryCategories handler adds
        // is among those whose elements are collected.
        [Fact]
        public void ACategoryAddedByAHandlerIsCollected()
        {
            string model = Path.GetTempFileName();
            File.WriteAllText(model, "familytype Plate family=Plates type=Plate category=-2000240\n");
            UIApplication ui = BimHost.Load(ModelFile.Read(model));
            var parameters = new REX.Common.Revit.Parameters.REXBaseParameters();
            parameters.QueryCategories += list => list.Add((BuiltInCategory)(-2000240));

            parameters.Setup(ui.Application, null, false);

            Assert.Contains(parameters.GetElements(), e => e.Name == "Plate");
            File.Delete(model);
        }
    }
}
