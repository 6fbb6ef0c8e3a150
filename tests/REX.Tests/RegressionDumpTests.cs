using System.IO;
using Autodesk.Revit.DB;
using DRevitTestDump;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // 026: the regression dump runs each query beside the dispatcher file and writes its result.
    public class RegressionDumpTests
    {
        [Fact]
        public void EachQueryOfTheMomentGetsItsResultFile()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, "levels_query.xml"), "<allLevels/>");
            File.WriteAllText(Path.Combine(dir, "later_query.xml"), "<allLevels runMoment=\"afterUpdate\"/>");
            File.WriteAllText(Path.Combine(dir, "grids_query.xml"), "<allGrids/>");
            Document doc = Host.BimHost.Load(Sample("building.model")).ActiveUIDocument.Document;

            new Dumper().Dump(doc, "afterSend", Path.Combine(dir, "dispatcher.xml"));

            string result = File.ReadAllText(Path.Combine(dir, "levels_result.xml"));
            Assert.Contains("Level1", result);
            Assert.Contains("Level2", result);
            Assert.DoesNotContain("EXCEPTION_THROWN", result);
            Assert.DoesNotContain("EXCEPTION_THROWN", File.ReadAllText(Path.Combine(dir, "grids_result.xml")));
            Assert.False(File.Exists(Path.Combine(dir, "later_result.xml")));
            Directory.Delete(dir, true);
        }
    }
}
