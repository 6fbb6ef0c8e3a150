using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using RobotOM;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // 022, beam reinforcement, started as its hosts start it (stubs/Host): the main form
    // is answered OK by the Host's auto-OK, then the host model is read back.
    public class BeamReinforcementTests
    {
        // in the BIM host: on the selected concrete beam its main form opens; OK creates the
        // beam's stirrups and longitudinal bars as Rebar elements hosted by the beam, of the
        // document's bar types.
        [Fact]
        public void BeamInTheBimHostGetsItsRebars()
        {
            UIApplication ui = BimHost.Load(Sample("beam.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance beam = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "B1");
            string message = "";

            Result result = BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message);

            Assert.Equal(Result.Succeeded, result);
            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Assert.All(rebars, r => Assert.Same(beam, r.Host));
            Assert.All(rebars, r => Assert.Contains(r.BarType, doc.AllElements.OfType<RebarBarType>()));
            Assert.Contains(rebars, r => r.Style == RebarStyle.StirrupTie);
            Assert.Contains(rebars, r => r.Style == RebarStyle.Standard);
            // the first stirrup set starts at its zone's start, past the face of support C1 (half its 1.312 width), not at the beam's end
            Assert.All(rebars.First(r => r.Style == RebarStyle.StirrupTie).Curves, c => Assert.InRange(c.get_EndPoint(0).X, 0.656, 19.68 - 0.656));
            // and its last stirrup stands no further than the face of C2, the support at the beam's end (19.68 - 0.656)
            Rebar set = rebars.First(r => r.Style == RebarStyle.StirrupTie);
            double last = set.Curves[0].get_EndPoint(0).X + set.Normal.X * set.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING).AsDouble() * (set.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS).AsInteger() - 1);
            Assert.InRange(last, 0.656, 19.68 - 0.656 + 1e-6);
            // its legs sit the cover (Cover-50, 0.164) in from the faces of the 0.984 x 1.64 beam about its axis (y 0, z 11.48), to within the bar's radius
            Assert.All(rebars.First(r => r.Style == RebarStyle.StirrupTie).Curves, c =>
            {
                Assert.InRange(0.492 - System.Math.Abs(c.get_EndPoint(0).Y), 0.164, 0.164 + 0.0394 / 2 + 1e-6);
                Assert.InRange(0.82 - System.Math.Abs(c.get_EndPoint(0).Z - 11.48), 0.164, 0.164 + 0.0394 / 2 + 1e-6);
            });
            // every bar, the end legs of the bottom bars too, lies inside the beam less the cover
            Assert.All(rebars, r => Assert.All(r.Curves.Cast<Curve>().SelectMany(c => new[] { c.get_EndPoint(0), c.get_EndPoint(1) }), p =>
            {
                double inside = 0.164 + r.BarType.BarDiameter / 2 - 1e-6;
                Assert.InRange(p.X, inside, 19.68 - inside);
                Assert.InRange(System.Math.Abs(p.Y), 0, 0.492 - inside);
                Assert.InRange(System.Math.Abs(p.Z - 11.48), 0, 0.82 - inside);
            }));
        }

        // the same start in a metric project: the new beam's smallest stirrup spacing is its metric
        // default, 1 cm (0.035 ft, 0.010668 m, is the imperial one)
        [Fact]
        public void BeamInAMetricProjectTakesTheMetricDefaults()
        {
            UIApplication ui = BimHost.Load(Sample("beam.model"));
            string message = "";
            double smallest = 0;
            AutoOk.Answer = form =>
            {
                object extension = ((REX.Common.REXExtensionForm)form).ThisExtension;
                object data = extension.GetType().GetMethod("GetBeamData").Invoke(extension, null);
                object concrete = data.GetType().GetField("Concrete").GetValue(data);
                smallest = (double)concrete.GetType().GetMethod("GetMinMiddleSpacing").Invoke(concrete, null);
            };
            try
            {
                Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message));
            }
            finally
            {
                AutoOk.Answer = null;
            }

            Assert.Equal(0.01, smallest, 6);
        }

        // two beams meeting end to end (samples/beam-line.model: B1 0-6 m, B2 6-10 m) are one beam of
        // two spans with no support between them: each span's stirrups on its own beam, every bar within
        // the 10 m; the second size (16M) picked for the stirrups on the stirrup page keeps its type,
        // the longitudinal bars keep theirs (12M).
        [Fact]
        public void TwoBeamsEndToEndGetTheirOwnBarsOfTheChosenSizes()
        {
            UIApplication ui = BimHost.Load(Sample("beam-line.model"));
            Document doc = ui.ActiveUIDocument.Document;
            string message = "";
            AutoOk.Answer = form =>
            {
                // the stirrup page (the engine shows it in the form's panel) and its bar list
                object extension = ((REX.Common.REXExtensionForm)form).ThisExtension;
                System.Windows.Forms.Control page = (System.Windows.Forms.Control)extension.GetType().GetMethod("GetBeamControl").Invoke(extension, null);
                System.Windows.Forms.ComboBox bars = (System.Windows.Forms.ComboBox)page.Controls.Find("comboBox2", true).Single();
                bars.SelectedIndex = bars.Items.Count - 1;
            };
            try
            {
                Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message));
            }
            finally
            {
                AutoOk.Answer = null;
            }

            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Rebar[] stirrups = rebars.Where(r => r.Style == RebarStyle.StirrupTie).ToArray();
            Assert.All(stirrups, r => Assert.Equal("16M", r.BarType.Name));
            Assert.All(rebars.Where(r => r.Style == RebarStyle.Standard), r => Assert.Equal("12M", r.BarType.Name));
            Assert.All(rebars.SelectMany(r => r.Curves), c => Assert.InRange(c.get_EndPoint(0).X, 0, 32.808));
            Assert.Contains(stirrups, r => r.Host.Name == "B1" && r.Curves.All(c => c.get_EndPoint(0).X < 19.685));
            Assert.Contains(stirrups, r => r.Host.Name == "B2" && r.Curves.All(c => c.get_EndPoint(0).X > 19.685));
        }

        // beams meeting in columns, selected out of their order along the line and both end ones drawn
        // outward (beam-line.model's types; B1 from 6 to 10 m, B2 from 6 back to 0 m, B3 from 14 back to 10 m; a
        // 400x400 column at 0, 6, 10 and 14 m, at 6 m a 300x300 one on it): each stirrup stands outside
        // every 400x400 column, every bar within the 14 m less the cover.
        [Fact]
        public void BeamsMeetingInColumnsInAnyOrderKeepTheirBarsBetweenTheColumns()
        {
            string path = Path.Combine(Path.GetTempPath(), "rex-beams-" + System.Guid.NewGuid().ToString("N") + ".model");
            string column = "family=Concrete-Rectangular-Column type=400x400 base=Level1 top=Level2 material=C30 at=";
            string beam = "family=Concrete-Rectangular-Beam type=300x500 level=Level2 material=C30 selected ";
            double[] columns = { 0, 19.685, 32.808, 45.931 };
            File.WriteAllLines(path, File.ReadAllLines(Sample("beam-line.model").FileName).Where(l => !l.StartsWith("beam ") && !l.StartsWith("column ")).Concat(new[]
            {
                "level Level3 elevation=22.96",
                "column U2 family=Concrete-Rectangular-Column family.FAMILY_STRUCT_MATERIAL_TYPE=2 type=300x300 type.b=0.984 type.h=0.984 at=19.685,0 base=Level2 top=Level3 material=C30",
                "column C1 type.b=1.312 type.h=1.312 " + column + "0,0",
                "column C2 " + column + "19.685,0", "column C3 " + column + "32.808,0", "column C4 " + column + "45.931,0",
                "beam B1 family.FAMILY_STRUCT_MATERIAL_TYPE=2 type.b=0.984 type.h=1.64 " + beam + "from=19.685,0,11.48 to=32.808,0,11.48",
                "beam B2 " + beam + "from=19.685,0,11.48 to=0,0,11.48",
                "beam B3 " + beam + "from=45.931,0,11.48 to=32.808,0,11.48",
            }));
            ModelFile model = ModelFile.Read(path);
            File.Delete(path);
            UIApplication ui = BimHost.Load(model);
            string message = "";

            Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message));

            Rebar[] rebars = ui.ActiveUIDocument.Document.AllElements.OfType<Rebar>().ToArray();
            Rebar[] stirrups = rebars.Where(r => r.Style == RebarStyle.StirrupTie).ToArray();
            Assert.Equal(new[] { "B1", "B2", "B3" }, stirrups.Select(r => r.Host.Name).OrderBy(n => n));
            Assert.All(stirrups, r =>
            {
                double spacing = r.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING).AsDouble();
                for (int i = 0; i < r.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS).AsInteger(); i++)
                {
                    double x = r.Curves[0].get_EndPoint(0).X + r.Normal.X * spacing * i;
                    Assert.All(columns, c => Assert.True(System.Math.Abs(x - c) > 0.656 - 1e-6, x + " in the column at " + c));
                }
            });
            Assert.All(rebars.SelectMany(r => r.Curves.Cast<Curve>()), c => Assert.InRange(c.get_EndPoint(0).X, 0.164, 45.931 - 0.164));
        }

        // automation: a program that scripts the BIM host takes the module's API on the selected
        // beam (no window) and has it generate the beam's rebars from a template (saved first as the
        // user saves one from the module).
        [Fact]
        public void BeamRebarsFromATemplateThroughTheApi()
        {
            UIApplication ui = BimHost.Load(Sample("beam.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance beam = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "B1");
            string template = Path.Combine(Path.GetTempPath(), "rex-beam-" + System.Guid.NewGuid().ToString("N") + ".tpl");
            List<string> errors = BimHost.ExecuteApi(new REX.DReinfBeam.Application(), ui, template);
            Assert.True(File.Exists(template));
            File.Delete(template);

            Assert.Empty(errors);
            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Assert.NotEmpty(rebars);
            Assert.All(rebars, r => Assert.Same(beam, r.Host));
        }

        // in the detailing host, its drawing command on an empty reinforcement drawing (stubs/Host/
        // samples/beam-drawing.model): the main form opens on the module's default beam; OK draws the
        // beam's elevation with its top and bottom bars and its stirrups in their zone, each bar with
        // its description (placed by the bar as read back from the drawing), and the beam element.
        [Fact]
        public void BeamInTheDetailingHostIsDrawnWithItsBars()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("beam-drawing.model"));

            Assert.True(DetailingStart.Start(typeof(REX.DReinfBeam.Application), DetailingStart.Context(h, "SOLRADEXCreate")));

            List<string> kinds = h.Database.Entities.SelectMany(e => e.Data.AttributeKeys).ToList();
            Assert.Contains("STIRRUPRECTANGULAR", kinds);
            Assert.Contains("DISTRLINEARZONE", kinds);
            Assert.Contains("RBCR_ATT_BEAM", kinds);
            int[] bars = h.Database.Entities.Where(e => e.Data.AttributeKeys.Contains("BAR")).Select(e => e.Id).ToArray();
            int[] described = h.Database.Entities.Where(e => e.Data.AttributeKeys.Contains("DESCRIPTION_BAR"))
                .Select(e => e.Data.Attribute("DESCRIPTION_BAR").Get<int>("ID")).ToArray();
            Assert.Equal(2, bars.Length);
            Assert.Subset(new HashSet<int>(described), new HashSet<int>(bars));
            // the elevation's outline is drawn once (the formwork drawn again with its support axes drew it twice)
            string[] lines = h.Database.Entities.Where(e => e.Kind == "AcDbPolyline").Select(e => string.Join(";", e.Points.Select(p => string.Join(",", p)))).ToArray();
            Assert.Equal(lines.Length, lines.Distinct().Count());
            // the stirrup's hooks are its default hook of 135 degrees (hook angles in degrees taken for radians drew 5157 or 7735)
            Autodesk.SOLRADEX.StandIn.ValueBag stirrup = h.Database.Entities.First(e => e.Data.AttributeKeys.Contains("STIRRUPRECTANGULAR")).Data.Attribute("STIRRUPRECTANGULAR");
            Assert.Equal(new[] { 135, 135 }, Enumerable.Range(0, stirrup.Count("HOOKANGLES")).Select(j => System.Convert.ToInt32(stirrup.Get("HOOKANGLES", j))));
            // the descriptions' columns are in the drawing's cm, as its points (in mm they lay ten times too far: XRIGHT 3602.5)
            double xRight = h.Database.Entities.First(e => e.Data.AttributeKeys.Contains("DESCRIPTION_BAR")).Data.Attribute("DESCRIPTION_BAR").Get<double>("XRIGHT");
            Assert.InRange(xRight, 0, h.Database.Entities.Where(e => e.Kind == "AcDbPolyline").SelectMany(e => e.Points).Max(p => p[0]));
        }

        // the module's drawing panel: a circle of radius 40 given in whole pixels is 80 pixels across
        [Fact]
        public void CircleDrawnOnTheDrawingPanelIsTwiceItsRadiusAcross()
        {
            using (DrawControl.DrawingControl panel = new DrawControl.DrawingControl { Width = 200, Height = 200 })
            {
                panel.Initialize();
                panel.DrawCircle(10, 10, 40, System.Drawing.Pens.Black, System.Drawing.Pens.Black, System.Drawing.Pens.Black);

                object picture = typeof(DrawControl.DrawingControl).GetField("pictDraw", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(panel);
                System.Drawing.Bitmap drawn = (System.Drawing.Bitmap)picture.GetType().GetMethod("GetBaseBitmap").Invoke(picture, null);
                int[] xs = Enumerable.Range(0, drawn.Width).Where(x => Enumerable.Range(0, drawn.Height).Any(y => drawn.GetPixel(x, y).ToArgb() == System.Drawing.Color.Black.ToArgb())).ToArray();
                Assert.InRange(xs.Max() - xs.Min(), 79, 81);
            }
        }

        // its 3D command (SOLRADEXCreate3d) on the same drawing: the beam's 3D reinforcement model,
        // every bar point within the 3.6 x 0.4 x 0.6 m beam (X along it, Y across, Z up from its bottom; the
        // legs' length below is the module's saved setting): the top bar bent down at both ends was folded
        // up to 1.07 m, its plane's normal along its hooks
        [Fact]
        public void BeamInTheDetailingHostGetsIts3dBarsInsideTheBeam()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("beam-drawing.model"));

            Assert.True(DetailingStart.Start(typeof(REX.DReinfBeam.Application), DetailingStart.Context(h, "SOLRADEXCreate3d")));

            RO3dDataLib.RO3dMngr model = (RO3dDataLib.RO3dMngr)h.Database.Settings.Attribute("RO3D").Get("MANAGER");
            List<ROGeLib.ROGePoint3d> points = new List<ROGeLib.ROGePoint3d>();
            Collect(model.Elements.Get(1).Reinforcement, points, new HashSet<object>());
            Assert.Contains(points, p => p.Z > 0.5);
            Assert.All(points, p => Assert.True(p.X > -1e-6 && p.X < 3.6 + 1e-6 && System.Math.Abs(p.Y) < 0.2 + 1e-6 && p.Z < 0.6 + 1e-6, p.X + "," + p.Y + "," + p.Z));
            // the closed stirrup is its rectangle of line segments, not one circle through its corners
            List<RO3dDataLib.IRO3dReShapeCircle> circles = new List<RO3dDataLib.IRO3dReShapeCircle>();
            Collect(model.Elements.Get(1).Reinforcement, circles, new HashSet<object>());
            Assert.Empty(circles);
        }

        // the objects of a kind in the stand-in's 3D model (its bar shapes and distributions keep them in their fields)
        internal static void Collect<T>(object o, List<T> points, HashSet<object> seen)
        {
            if (o == null || o is string || o.GetType().IsValueType || !seen.Add(o))
                return;
            if (o is T)
                points.Add((T)o);
            else if (o is System.Collections.IEnumerable)
                foreach (object item in (System.Collections.IEnumerable)o) Collect(item, points, seen);
            else
                for (System.Type t = o.GetType(); t != null; t = t.BaseType)
                    foreach (System.Reflection.FieldInfo f in t.GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly))
                        Collect(f.GetValue(o), points, seen);
        }

        // its 3D shape command (SOLRADEXCreate3dShape) on the same drawing, with bars read from a host
        // kept in the beam (its anchorage: bars of one 3 m shape of one type, each with its layout along
        // Y, of that many bars at 10 cm, or of none): a kept bar past the layouts is one laid out alone,
        // one item with the other such bar (it stopped the model: none was made)
        [Fact]
        public void KeptBarPastTheLayoutsIsLaidOutAlone()
        {
            Assert.Equal(1, KeptBarItems(2, 0));
        }

        // with a layout of three bars for the first of three kept bars: the other two, laid out alone,
        // are one item between them, the first its own item (they joined the first's layout, an item
        // each: 3)
        [Fact]
        public void KeptBarsOfOneShapeLaidOutAloneAreOneItem()
        {
            Assert.Equal(2, KeptBarItems(3, 3, 0, 0));
        }

        // the bar items of the 3D shape model of the default beam with that many kept bars and their
        // layouts' bar counts
        static int KeptBarItems(int bars, params int[] layouts)
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("beam-drawing.model"));
            System.Reflection.Assembly rex = typeof(REX.DReinfBeam.Application).Assembly;
            System.Type barType = rex.GetType("HookModels.BarHookData", true), shapeType = rex.GetType("CurvedShapes.CurvedRebarShape", true), groupType = rex.GetType("BarGroups.BarGroup", true);
            AutoOk.Answer = form =>
            {
                object extension = ((REX.Common.REXExtensionForm)form).ThisExtension;
                object data = extension.GetType().GetMethod("GetBeamData").Invoke(extension, null);
                object anchorage = data.GetType().GetField("Anchorage").GetValue(data);
                anchorage.GetType().GetMethod("SetEnabled").Invoke(anchorage, new object[] { true });
                System.Collections.IList loads = (System.Collections.IList)anchorage.GetType().GetMethod("GetLoads").Invoke(anchorage, null);
                System.Collections.IList supports = (System.Collections.IList)anchorage.GetType().GetMethod("GetSupports").Invoke(anchorage, null);
                for (int i = 0; i < bars; i++)
                {
                    object bar = System.Activator.CreateInstance(barType);
                    barType.GetField("BarPoints").SetValue(bar, new[] { 0.3, -0.1 + 0.1 * i, 0.05, 3.3, -0.1 + 0.1 * i, 0.05 });
                    barType.GetField("Directions").SetValue(bar, new[] { 0.0, 1.0, 0.0 });
                    barType.GetField("Diameter").SetValue(bar, 0.012);
                    barType.GetField("ShapeDiameter").SetValue(bar, 0.012);
                    barType.GetField("SteelGrade").SetValue(bar, "B500");
                    barType.GetField("PointCount").SetValue(bar, 2);
                    object shape = System.Activator.CreateInstance(shapeType, bar);
                    shapeType.GetField("TypeName").SetValue(shape, "z");
                    shapeType.GetField("Identifier").SetValue(shape, "00");
                    loads.Add(shape);
                }
                foreach (int count in layouts)
                {
                    System.Array groups = System.Array.CreateInstance(groupType, count > 0 ? 1 : 0);
                    if (count > 0)
                    {
                        groups.SetValue(System.Activator.CreateInstance(groupType), 0);
                        groupType.GetMethod("Set").Invoke(groups.GetValue(0), new object[] { 0.0, 0.1 * (count - 1), 0.1, count });
                    }
                    supports.Add(System.Activator.CreateInstance(rex.GetType("ExportItems.ContourSegments", true), groups));
                }
            };
            try
            {
                DetailingStart.Start(typeof(REX.DReinfBeam.Application), DetailingStart.Context(h, "SOLRADEXCreate3dShape"));
            }
            finally
            {
                AutoOk.Answer = null;
            }
            RO3dDataLib.RO3dMngr model = (RO3dDataLib.RO3dMngr)h.Database.Settings.Attribute("RO3D").Get("MANAGER");
            return model.Elements.Get(1).Reinforcement.Items.Count;
        }

        // in the analysis program: on the RC beam open in its RC beam module (two spans, stubs/Host/
        // samples/rcbeam.model) the main form opens; OK writes the designed bars back into the beam:
        // its longitudinal bars and the transversal ones of both spans, each span's from end to end
        // (along the beam, the beam's X, from the outer face of its first support: the first span's
        // clear length runs from 0.4 to 6.0 m); every bar inside the 12.4 x 0.3 x 0.5 m beam (Y
        // across it, Z through its height, both from a corner of its section).
        [Fact]
        public void RcBeamInTheAnalysisProgramGetsItsBars()
        {
            AnalysisHost.Load(Sample("rcbeam.model"));
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            RCMemberBase beam = (RCMemberBase)((IRobotProjectComponent)components.Get(IRobotProjectComponentType.I_PCT_RCBEAM, components.GetLevelName(1)).Get(1)).Data;
            AutoOk.Arm();

            Assert.True(new REX.DReinfBeam.ExtensionModule().Run());

            RCReinforcingBarClass[] bars = ((RCReinforcingBarsClass)((RCReinforcementClass)beam.Reinforcement).Bars).Cast<RCReinforcingBarClass>().ToArray();
            Assert.Contains(bars, b => b.Type == butl.IRCBarType.I_BT_LONGITUDINAL_STRAIGHT);
            Assert.Contains(bars, b => b.Type == butl.IRCBarType.I_BT_TRANSVERSAL && b.Position.X < 1.0);
            Assert.Contains(bars, b => b.Type == butl.IRCBarType.I_BT_TRANSVERSAL && b.Position.X > 5.0 && b.Position.X < 5.8);
            Assert.Contains(bars, b => b.Type == butl.IRCBarType.I_BT_TRANSVERSAL && b.Position.X > 6.0);
            Assert.All(bars, b =>
            {
                Assert.InRange(b.Position.X, 0, 12.4);
                Assert.InRange(b.Position.Y, 0, 0.3);
                Assert.InRange(b.Position.Z, 0, 0.5);
            });
        }

        // the beam's required reinforcement areas (the data kept with the beam): two sets at the same
        // positions whose top areas differ compare unequal (any two sets compared equal)
        [Fact]
        public void RequiredAreasThatDifferCompareUnequal()
        {
            System.Type t = typeof(REX.DReinfBeam.ExtensionModule).Assembly.GetType("BeamDesign.BeamDesignData+ExtraSpanData");
            object a = System.Activator.CreateInstance(t, new object[] { null });
            object b = System.Activator.CreateInstance(t, new object[] { null });
            ((List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea>)t.GetField("ReinfAreas").GetValue(a)).Add(new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam(1.0, 0.0004, 0.0008));
            ((List<REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfArea>)t.GetField("ReinfAreas").GetValue(b)).Add(new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam(1.0, 0.0012, 0.0008));

            Assert.False((bool)t.GetMethod("op_Equality").Invoke(null, new[] { a, b }));
            Assert.True((bool)t.GetMethod("op_Equality").Invoke(null, new[] { a, a }));
        }

        // beam-line.model's two spans with the bars divided over the support (the bars page's span
        // division, ticked as its data holds it, without its handler's refresh of the additional-bars
        // page) and 16M top bars over 12M bottom ones: the second span's top bars lie at the first
        // span's height (each span moved them again by half the diameters' difference: 2 mm lower)
        [Fact]
        public void TopBarsDividedPerSpanLieAtOneHeight()
        {
            UIApplication ui = BimHost.Load(Sample("beam-line.model"));
            Document doc = ui.ActiveUIDocument.Document;
            string message = "";
            AutoOk.Answer = form =>
            {
                object extension = ((REX.Common.REXExtensionForm)form).ThisExtension;
                System.Windows.Forms.Control page = (System.Windows.Forms.Control)extension.GetType().GetMethod("GetSupportControl").Invoke(extension, null);
                System.Reflection.FieldInfo loaded = page.GetType().GetField("isLoaded", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                loaded.SetValue(page, false);
                ((System.Windows.Forms.CheckBox)page.Controls.Find("chkDivision", true).Single()).Checked = true;
                loaded.SetValue(page, true);
                System.Windows.Forms.ComboBox bars = (System.Windows.Forms.ComboBox)page.Controls.Find("comboBox2", true).Single();
                bars.SelectedIndex = bars.Items.Count - 1;
            };
            try
            {
                Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message));
            }
            finally
            {
                AutoOk.Answer = null;
            }

            Rebar[] top = doc.AllElements.OfType<Rebar>().Where(r => r.BarType.Name == "16M").ToArray();
            Assert.Contains(top, r => r.Host.Name == "B2");
            Assert.All(top, r => Assert.Equal(top[0].Curves.First().get_EndPoint(0).Z, r.Curves.First().get_EndPoint(0).Z, 4));
        }
    }
}
