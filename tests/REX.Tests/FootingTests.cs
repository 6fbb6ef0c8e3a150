using System.IO;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using Xunit;

namespace REX.Tests
{
    // 014, spread-footing reinforcement (issue 11), started as the BIM host starts it (stubs/Host).
    public class FootingTests
    {
        private static ModelFile Sample(string name)
        {
            string dir = Path.GetDirectoryName(typeof(FootingTests).Assembly.Location);
            return ModelFile.Read(Path.Combine(dir, "..", "..", "..", "..", "stubs", "Host", "samples", name));
        }

        // (a) The steps of the start DirectRevitAccess.Execute up to its window: the context is filled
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

        // (a) The run after OK, from the host's start: the main form is answered OK (the Host's
        // auto-OK), the calculation lays out the mat, the dowels and the pier stirrup, and the run
        // creates them as Rebar elements hosted by the selected footing, with the model's bar type
        // and, on the stirrup, the model's stirrup hook type; the run ends without errors and the
        // window closes.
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
        }

        private static bool IsVertical(Curve c)
        {
            XYZ a = c.GetEndPoint(0), b = c.GetEndPoint(1);
            return System.Math.Abs(a.X - b.X) < 1e-9 && System.Math.Abs(a.Y - b.Y) < 1e-9 && System.Math.Abs(a.Z - b.Z) > 1e-9;
        }
    }
}
