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
        // part of this test: the Rebar generation still stops on the bar sets and the window then
        // stays open (see the report of issue 11).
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
    }
}
