using System.IO;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using DRevitTestDump;
using Xunit;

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
            Document doc = new Document(new Application(), "model", false);
            doc.AddElement(new Level { Name = "Level 1", Elevation = 0 });
            doc.AddElement(new Level { Name = "Level 2", Elevation = 10 });

            new Dumper().Dump(doc, "afterSend", Path.Combine(dir, "dispatcher.xml"));

            string result = File.ReadAllText(Path.Combine(dir, "levels_result.xml"));
            Assert.Contains("Level 1", result);
            Assert.Contains("Level 2", result);
            Assert.DoesNotContain("EXCEPTION_THROWN", result);
            Assert.False(File.Exists(Path.Combine(dir, "later_result.xml")));
            Directory.Delete(dir, true);
        }
    }
}
