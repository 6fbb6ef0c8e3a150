using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // 014, spread-footing reinforcement, started as the BIM host and the detailing host start it (stubs/Host).
    public class FootingTests
    {
        // The steps of the start DirectRevitAccess.Execute up to its window: the context is filled
        // from the command and the selected footing (a rectangular concrete column on a rectangular
        // concrete footing), the engine is loaded and the module's Application created: the footing
        // handler takes the footing and its section analysis, and the licence stand-in answers Demo
        // (rectangular sections are allowed at that level). The window and the run after OK are not
        // part of this test (see the next one).
        [Fact]
        public void SpreadFootingStartTakesTheSelectedFootingAtDemoLevel()
        {
            UIApplication ui = BimHost.Load(Sample("footing.model"));
            Document doc = ui.ActiveUIDocument.Document;
            ExternalCommandData commandData = new ExternalCommandData(ui);
            ElementSet elements = ui.ActiveUIDocument.Selection.Elements;
            string message = "";

            REX.DReinfFootingSpread.Application application = new REX.DReinfFootingSpread.Application();
            REXContext context = new REXContext();
            context.Control.Mode = REXMode.Editing;
            context.Control.ControlMode = REXControlMode.Revit;
            new REX.Common.REXDirectRevitAccess().PresetContext(ref commandData, ref message, ref elements, ref context);
            Assert.True(new REXEnvironment(EngineLocator.GetEngineVersionName()).LoadEngine(ref context));
            AutoOk.Arm();

            Assert.True(application.Create(ref context));
            Assert.Equal(REXLevel.Demo, application.GetExtension().System.Level);
            Assert.False(application.GetExtension().System.HasErrors());
            Assert.Empty(doc.AllElements.OfType<Rebar>());
        }

        // The run after OK, from the host's start: the main form is answered OK (the Host's
        // auto-OK), the calculation lays out the mat, the dowels and the pier stirrup, and the run
        // creates them as Rebar elements hosted by the selected footing, with the model's bar type
        // and, on the stirrup, the model's stirrup hook type; the run ends without errors and the
        // window closes. The bars keep the data's default cover (5 cm) from the footing's faces:
        // the mat above the footing's bottom and in from its sides, the stirrup under its top,
        // laid out down from there at the page's spacing (20 cm).
        [Fact]
        public void SpreadFootingRunAfterOkCreatesItsRebarsOnTheFooting()
        {
            UIApplication ui = BimHost.Load(Sample("footing.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance footing = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "F1");
            string message = "";

            Result result = BimHost.Execute(new REX.DReinfFootingSpread.DirectRevitAccess(), ui, ref message);

            Assert.Equal(Result.Succeeded, result);
            Rebar[] rebars = doc.AllElements.OfType<Rebar>().ToArray();
            Assert.All(rebars, r => Assert.Same(footing, r.Host));
            Assert.All(rebars, r => Assert.Equal("12M", r.BarType.Name));
            // the pier stirrup: a closed tie of four legs around the column, in a level plane
            Rebar tie = Assert.Single(rebars, r => r.Style == RebarStyle.StirrupTie);
            Assert.Equal(4, tie.Curves.Count);
            Assert.Equal("Stirrup-135", tie.StartHook.Name);
            Assert.Equal("Stirrup-135", tie.EndHook.Name);
            Assert.All(tie.Curves, c => Assert.Equal(c.GetEndPoint(0).Z, c.GetEndPoint(1).Z, 6));
            // the dowels: four vertical bars at the column's corners; the mat: level bars
            Rebar[] bars = rebars.Where(r => r.Style == RebarStyle.Standard).ToArray();
            Assert.Equal(4, bars.Count(r => IsVertical(r.Curves.Single())));
            Assert.Equal(2, bars.Count(r => !IsVertical(r.Curves.Single())));
            // straight bars: the pages' first hook entry for the mat and the dowels is no hook
            Assert.All(bars, r => Assert.Null(r.StartHook));
            // the covers, in the model's feet: the footing 6.56 ft square about the origin, its
            // bottom 1.64 ft under its top at 0
            double cover = 0.05 / 0.3048;
            Curve mat = bars.Where(r => !IsVertical(r.Curves.Single())).Select(r => r.Curves.Single()).OrderBy(c => c.GetEndPoint(0).Z).First();
            // the mat's lower bars half their 0.0394 ft diameter above the cover (the cover to their face)
            Assert.Equal(-1.64 + cover + 0.0394 / 2, mat.GetEndPoint(0).Z, 6);
            Assert.Equal(-3.28 + cover, System.Math.Min(mat.GetEndPoint(0).X, mat.GetEndPoint(1).X), 6);
            Assert.Equal(3.28 - cover, System.Math.Max(mat.GetEndPoint(0).X, mat.GetEndPoint(1).X), 6);
            Assert.Equal(-cover, tie.Curves[0].GetEndPoint(0).Z, 6);
            // the tie and the dowels around the column (1.312 ft square about the origin): the tie in
            // from its faces by the cover, the dowels inside the tie (half the tie's and half their
            // own 0.0394 ft diameter further in)
            double tieIn = 1.312 / 2 - cover, dowelIn = tieIn - 0.0394;
            Assert.All(tie.Curves.Select(c => c.GetEndPoint(0)), p =>
            {
                Assert.Equal(tieIn, System.Math.Abs(p.X), 6);
                Assert.Equal(tieIn, System.Math.Abs(p.Y), 6);
            });
            Assert.All(bars.Where(r => IsVertical(r.Curves.Single())).Select(r => r.Curves.Single().GetEndPoint(0)), p =>
            {
                Assert.Equal(dowelIn, System.Math.Abs(p.X), 6);
                Assert.Equal(dowelIn, System.Math.Abs(p.Y), 6);
            });
            // (0.5 m - 2 x 5 cm) / 20 cm: two ties
            Assert.Equal(2, tie.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS).AsInteger());
            Assert.Equal(0.2 / 0.3048, tie.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING).AsDouble(), 6);
            // each mat bar is a set laid out over the footing: (2.0 m - 2 x 5 cm) / 20 cm, 10 bars
            Assert.All(bars.Where(r => !IsVertical(r.Curves.Single())), r =>
            {
                Assert.Equal(10, r.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS).AsInteger());
                Assert.Equal(0.2 / 0.3048, r.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING).AsDouble(), 6);
            });
        }

        // The run on two selected footings away from the origin (footing-offset.model: 3.0 x 2.4 m,
        // 3.0 m along X, at (10,5) and (20,5) m, each with its column 0.5 m along X and 0.3 m along Y
        // off its centre), run twice: each footing holds one set of bars (the second run replaces the
        // first one's), in that footing's frame: the mat and the sets it is laid out to within the
        // footing's plan at the cover, its bars along the footing's sides, the dowels around the column.
        [Fact]
        public void SpreadFootingRunPutsOneSetOnEachSelectedFootingWhereItStands()
        {
            UIApplication ui = BimHost.Load(Sample("footing-offset.model"));
            Document doc = ui.ActiveUIDocument.Document;
            const double foot = 0.3048, cover = 0.05;
            // each column 1.3 m along X off its footing's centre: beyond half the footing's width across, still on it (3.0 m along X)
            foreach (FamilyInstance column in doc.AllElements.OfType<FamilyInstance>().Where(e => e.Name.StartsWith("C")))
                column.Location.Move(new XYZ(0.8 / foot, 0, 0));
            // the footings' tops and the columns' base level 1 m below the origin
            foreach (FamilyInstance footing in doc.AllElements.OfType<FamilyInstance>().Where(e => e.Name.StartsWith("F")))
                footing.Location.Move(new XYZ(0, 0, -1 / foot));
            doc.AllElements.OfType<Level>().Single(l => l.Name == "Level1").Elevation = -1 / foot;
            string message = "";
            Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfFootingSpread.DirectRevitAccess(), ui, ref message));
            Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DReinfFootingSpread.DirectRevitAccess(), ui, ref message));

            foreach (string name in new[] { "F1", "F2" })
            {
                FamilyInstance footing = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == name);
                XYZ centre = ((LocationPoint)footing.Location).Point;
                Rebar[] rebars = doc.AllElements.OfType<Rebar>().Where(r => r.Host == footing).ToArray();
                Assert.Equal(7, rebars.Length);
                Rebar[] mat = rebars.Where(r => r.Style == RebarStyle.Standard && !IsVertical(r.Curves.Single())).ToArray();
                Assert.Equal(2, mat.Length);
                foreach (Rebar set in mat)
                {
                    Curve bar = set.Curves.Single();
                    XYZ along = bar.GetEndPoint(1) - bar.GetEndPoint(0);
                    // one bar along X over 3.0 m, the other along Y over 2.4 m, less the covers
                    Assert.Equal(System.Math.Abs(along.X) > 1e-6 ? (3.0 - 2 * cover) / foot : (2.4 - 2 * cover) / foot, along.GetLength(), 4);
                    XYZ last = set.Normal * set.get_Parameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING).AsDouble() * (set.get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS).AsInteger() - 1);
                    Assert.All(new[] { bar.GetEndPoint(0), bar.GetEndPoint(1), bar.GetEndPoint(0) + last }, p =>
                    {
                        Assert.InRange(p.X - centre.X, -(1.5 - cover) / foot - 1e-6, (1.5 - cover) / foot + 1e-6);
                        Assert.InRange(p.Y - centre.Y, -(1.2 - cover) / foot - 1e-6, (1.2 - cover) / foot + 1e-6);
                    });
                }
                // the dowels at the corners of the 0.4 m column, inside the tie (at the cover; 12 mm bars)
                Assert.All(rebars.Where(r => r.Style == RebarStyle.Standard && IsVertical(r.Curves.Single())).Select(r => r.Curves.Single().GetEndPoint(0)), p =>
                {
                    Assert.Equal(0.138 / foot, System.Math.Abs(p.X - centre.X - 1.3 / foot), 3);
                    Assert.Equal(0.138 / foot, System.Math.Abs(p.Y - centre.Y - 0.3 / foot), 3);
                });
            }
        }

        // Footings selected together take the first one's calculation: one whose column stands
        // elsewhere on it (footing-offset.model's C2 0.5 m along X nearer its centre) is named, and
        // no bars are created (its dowels stood at the first footing's column)
        [Fact]
        public void SpreadFootingRunRefusesAFootingUnlikeTheFirst()
        {
            UIApplication ui = BimHost.Load(Sample("footing-offset.model"));
            Document doc = ui.ActiveUIDocument.Document;
            doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "C2").Location.Move(new XYZ(-0.5 / 0.3048, 0, 0));
            string message = "";

            Assert.Equal(Result.Failed, BimHost.Execute(new REX.DReinfFootingSpread.DirectRevitAccess(), ui, ref message));
            Assert.Empty(doc.AllElements.OfType<Rebar>());
        }

        // Run for the analysis program, from the Host's start (revit-robot: the module's run in the
        // BIM host first, then its run in the "Robot" run context, the analysis program running, the
        // caller asking for the bars): the first selected footing of footing-offset.model (3.0 x 2.4 x
        // 0.6 m), reinforced by the first run, is exported into the RC footing open in the analysis
        // program: its dimensions, its cover and its bars in the footing's frame (about its bottom
        // centre), each with its length, direction and segments: the mat's two sets of 12 mm bars,
        // each spread 20 cm apart over its own distribution, across the footing's plan at the cover,
        // the pier's ties and the dowels as the BIM host lays them out.
        [Fact]
        public void SpreadFootingRunForTheAnalysisProgramExportsTheFooting()
        {
            Assert.Equal(0, BimHost.RunForAnalysis(Sample("footing-offset.model"), typeof(REX.DReinfFootingSpread.Application), Sample("footing-robot.model")));

            RobotOM.RobotProjectComponentMngr components = RobotOM.RobotHost.Application.Project.ComponentMngr;
            bsf.RCFoot foot = (bsf.RCFoot)((RobotOM.RobotProjectComponent)components.Get(RobotOM.IRobotProjectComponentType.I_PCT_RCFOOT, components.StdLevelName).Get(1)).Data;
            Assert.Equal(3.0, foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_WIDTH), 4);
            Assert.Equal(2.4, foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_DEPTH), 4);
            Assert.Equal(0.6, foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_HEIGHT), 4);
            Assert.Equal(0.05, foot.CalculationOptions.Cover, 6);
            butl.RCReinforcingBars bars = ((butl.RCReinforcement)foot.Reinforcement).Bars;
            butl.RCReinforcingBar[] placed = Enumerable.Range(1, bars.Count).Select(i => bars[i]).ToArray();
            butl.RCReinforcingBar[] mat = placed.Where(b => b.Type == butl.IRCBarType.I_RCBT_LONGITUDINAL).ToArray();
            // over 2.9 m: 15 bars 2.3 m long; over 2.3 m: 12 bars 2.9 m long
            butl.RCReinforcingBar[] first = mat.Where(b => b.SubType == (butl.IRCBarSubType.I_RCBST_DIR_X | butl.IRCBarSubType.I_RCBST_BOTTOM)).ToArray();
            butl.RCReinforcingBar[] second = mat.Where(b => b.SubType == (butl.IRCBarSubType.I_RCBST_DIR_Y | butl.IRCBarSubType.I_RCBST_BOTTOM)).ToArray();
            Assert.Equal(new[] { 15, 12 }, new[] { first.Length, second.Length });
            Assert.All(first, b => Assert.Equal(2.3, b.Shape.Length, 4));
            Assert.All(second, b => Assert.Equal(2.9, b.Shape.Length, 4));
            Assert.All(mat, b => Assert.Equal(b.Shape.Length, b.Shape.Segments[1].Length, 6));
            Assert.All(mat, b => Assert.Equal(0.012, b.Diameter, 4));
            Assert.Equal(0.2, Distance(first[0].Position, first[1].Position), 6);
            Assert.Equal(0.2, Distance(second[0].Position, second[1].Position), 6);
            // the cover to the bars' faces: the lower layer's centres 6 mm above it, the upper layer on it
            Assert.All(first, b => Assert.Equal(0.05 + 0.006, b.Position.Z, 4));
            Assert.All(second, b => Assert.Equal(0.05 + 0.012 + 0.006, b.Position.Z, 4));
            // both ends of every bar within the footing's plan (3.0 m along X, 2.4 m along Y) at the cover
            Assert.All(mat, b =>
            {
                foreach (double along in new[] { 0.0, b.Shape.Length })
                {
                    Assert.InRange(b.Position.X + b.DirectionX.X * along, -1.45 - 1e-6, 1.45 + 1e-6);
                    Assert.InRange(b.Position.Y + b.DirectionX.Y * along, -1.15 - 1e-6, 1.15 + 1e-6);
                }
            });
            // the pier's ties, (0.6 m - 2 x 5 cm) / 20 cm: three closed ties of four 0.3 m legs, 20 cm
            // apart down from under the top; the four dowels from the mat to the top; both at the
            // corners of the 0.4 m column (its centre 0.5 m and 0.3 m off the footing's): the ties at
            // the cover, the dowels inside them (12 mm bars)
            butl.RCReinforcingBar[] ties = placed.Where(b => b.Type == butl.IRCBarType.I_RCBT_TRANSVERSAL).ToArray();
            Assert.Equal(new[] { 0.55, 0.35, 0.15 }, ties.Select(b => System.Math.Round(b.Position.Z, 3)));
            Assert.All(ties, b => Assert.All(Enumerable.Range(1, 4), i => Assert.Equal(0.3, b.Shape.Segments[i].Length, 3)));
            butl.RCReinforcingBar[] dowels = placed.Where(b => b.SubType == butl.IRCBarSubType.I_RCBST_DOWEL).ToArray();
            Assert.Equal(4, dowels.Length);
            Assert.All(dowels, b => Assert.Equal(new[] { 0.05, 0.55 }, new[] { b.Position.Z, b.Shape.Length }.Select(v => System.Math.Round(v, 3))));
            Assert.All(ties, b => Assert.Equal(new[] { 0.15, 0.15 }, new[] { System.Math.Abs(b.Position.X - 0.5), System.Math.Abs(b.Position.Y - 0.3) }.Select(v => System.Math.Round(v, 3))));
            Assert.All(dowels, b => Assert.Equal(new[] { 0.138, 0.138 }, new[] { System.Math.Abs(b.Position.X - 0.5), System.Math.Abs(b.Position.Y - 0.3) }.Select(v => System.Math.Round(v, 3))));
        }

        private static double Distance(butl.RCVector a, butl.RCVector b)
        {
            return System.Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y) + (a.Z - b.Z) * (a.Z - b.Z));
        }

        // The detailing host's command SOLRADEXCreate on a reinforcement drawing (the Host's detailing
        // mode): the module opens with a new footing (a 2 m square footing under a 0.4 m square column),
        // OK runs the calculation with the drawing's bar norm, registers the bar families and draws the
        // footing: an element of the drawing's 3D reinforcement model with the footing's and the
        // column's bodies, the two bar layers of the mat, the dowels (one item) and the pier stirrup,
        // and the drawings generated for that element.
        [Fact]
        public void SpreadFootingInTheDetailingHostDrawsTheFootingWithItsBars()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("footing-drawing.model"));
            // the drawing saved in a folder of this run's own: the module keeps its data beside it
            string folder = Path.Combine(Path.GetTempPath(), "REX.Tests." + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            h.Database.FullName = Path.Combine(folder, h.Database.FullName);
            REXContext context = DetailingStart.Context(h, "SOLRADEXCreate");

            DetailingStart.Start(typeof(REX.DReinfFootingSpread.Application), context);

            Assert.Equal(REXResultType.Cancel, context.Extension.Result); // the main form's close after OK
            RO3dDataLib.RO3dMngr model = (RO3dDataLib.RO3dMngr)h.Database.Settings.Attribute("RO3D").Get("MANAGER");
            RO3dDataLib.IRO3dElement footing = Assert.Single(Enumerable.Range(1, model.Elements.Count).Select(model.Elements.Get));
            Assert.Equal(RO3dDataLib.EROElementType.RO3d_Footing, footing.ElementType);
            Assert.Equal(1, footing.Solid.MainBodies.Count);
            Assert.Equal(1, footing.Solid.AdjoiningBodies.Count);
            Assert.Equal(4, footing.Reinforcement.Items.Count);
            // the mat's first bar is straight: its two ends (a third, zero-length segment repeated its end)
            List<RO3dDataLib.IRO3dReBar> bars = new List<RO3dDataLib.IRO3dReBar>();
            BeamReinforcementTests.Collect(footing.Reinforcement, bars, new HashSet<object>());
            List<RO3dDataLib.IRO3dReShapeLineSegment> ends = new List<RO3dDataLib.IRO3dReShapeLineSegment>();
            BeamReinforcementTests.Collect(bars[0], ends, new HashSet<object>());
            Assert.Equal(2, ends.Count);
            // the mat's distribution runs from the footing's edge: its first bar at the cover, as the bar stands
            List<RO3dDataLib.IRO3dReDistrZone> zones = new List<RO3dDataLib.IRO3dReDistrZone>();
            BeamReinforcementTests.Collect(footing.Reinforcement, zones, new HashSet<object>());
            Assert.Equal(0.05, zones[0].LeftOffset, 6);
            Autodesk.SOLRADEX.StandIn.DrawingEntity drawing = Assert.Single(h.Database.Entities);
            Assert.Equal("DRAWING", drawing.Kind);
            Assert.Equal(footing.ReturnId().String, drawing.Text);
            Assert.True(File.Exists(Path.Combine(folder, "REX.DReinfFootingSpread.rex")));
            Directory.Delete(folder, true);
        }

        // The same command on a tapered footing, as the user makes one on the geometry page before
        // OK (the trapezoid shape, a 0.3 m slab under a 0.3 m taper up to a 0.6 m square top): the
        // taper's body is the footing element's with the slab's, so the element holds both.
        [Fact]
        public void SpreadFootingInTheDetailingHostDrawsATaperedFootingWithBothItsBodies()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("footing-drawing.model"));
            string folder = Path.Combine(Path.GetTempPath(), "REX.Tests." + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            h.Database.FullName = Path.Combine(folder, h.Database.FullName);
            REXContext context = DetailingStart.Context(h, "SOLRADEXCreate");
            System.Reflection.BindingFlags inner = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;
            AutoOk.Answer = form =>
            {
                System.Windows.Forms.Control page = Controls(form).FirstOrDefault(c => c.GetType().Name == "GeometryPanel");
                if (page == null)
                    return;
                ((System.Windows.Forms.ComboBox)page.GetType().GetField("cboimgFootShape", inner).GetValue(page)).SelectedIndex = 2;
                object units = page.GetType().GetField("dfm", inner).GetValue(page);
                foreach (var value in new[] { System.Tuple.Create("editGeomHTrap", 0.3), System.Tuple.Create("editGeomHfTrap", 0.3), System.Tuple.Create("editGeomAf", 0.6), System.Tuple.Create("editGeomBf", 0.6) })
                {
                    object box = page.GetType().GetField(value.Item1, inner).GetValue(page);
                    units.GetType().GetMethods().Single(m => m.Name == "SetDataBase" && m.GetParameters()[0].ParameterType != typeof(string)).Invoke(units, new object[] { box, value.Item2 });
                }
            };
            try
            {
                DetailingStart.Start(typeof(REX.DReinfFootingSpread.Application), context);
            }
            finally
            {
                AutoOk.Answer = null;
            }

            RO3dDataLib.RO3dMngr model = (RO3dDataLib.RO3dMngr)h.Database.Settings.Attribute("RO3D").Get("MANAGER");
            RO3dDataLib.IRO3dElement footing = Assert.Single(Enumerable.Range(1, model.Elements.Count).Select(model.Elements.Get));
            Assert.Equal(2, footing.Solid.MainBodies.Count);
            Directory.Delete(folder, true);
        }

        private static IEnumerable<System.Windows.Forms.Control> Controls(System.Windows.Forms.Control parent)
        {
            foreach (System.Windows.Forms.Control c in parent.Controls)
            {
                yield return c;
                foreach (System.Windows.Forms.Control d in Controls(c))
                    yield return d;
            }
        }

        private static bool IsVertical(Curve c)
        {
            XYZ a = c.GetEndPoint(0), b = c.GetEndPoint(1);
            return System.Math.Abs(a.X - b.X) < 1e-9 && System.Math.Abs(a.Y - b.Y) < 1e-9 && System.Math.Abs(a.Z - b.Z) > 1e-9;
        }
    }
}
