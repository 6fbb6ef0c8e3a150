/*
 * Runs the dumper on documents loaded from building.model, with query files in a new temporary
 * directory, and checks the result files it writes. Each name_query.xml beside the dispatcher path
 * gets a name_result.xml when the query runs at the moment passed in, here afterSend. DumpOf wraps
 * that round trip for one query and one extra model line and returns the parsed result.
 */
using System.IO;
using System.Linq;
using System.Xml.Linq;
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
            // Its runMoment is afterUpdate, not the afterSend passed to Dump, so no
            // later_result.xml may appear. The two queries without that attribute are expected to
            // run.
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

        [Fact]
        public void AQueryFileWithAnXmlDeclarationGetsItsResultFile()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            // An XML declaration before the root and a trailing newline must not stop the query
            // from being recognised.
            File.WriteAllText(Path.Combine(dir, "levels_query.xml"), "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<allLevels/>\n");
            Document doc = Host.BimHost.Load(Sample("building.model")).ActiveUIDocument.Document;

            new Dumper().Dump(doc, "afterSend", Path.Combine(dir, "dispatcher.xml"));

            bool written = File.Exists(Path.Combine(dir, "levels_result.xml"));
            Assert.True(written && File.ReadAllText(Path.Combine(dir, "levels_result.xml")).Contains("Level2"));
            Directory.Delete(dir, true);
        }

        // A level's name and an element's parameter name that hold a parenthesis are written as XML names.
        [Fact]
        public void ALevelNamedWithAParenthesisIsDumped()
        {
            XDocument result = DumpOf("<allLevels/>", "level Roof(3) elevation=22.96");

            // After a Level_ prefix, the parentheses are written as _x0028_ and _x0029_, while the
            // Name child keeps the level's name as given.
            Assert.Contains(result.Root.Elements(), e => e.Name.LocalName == "Level_Roof_x0028_3_x0029_" && e.Element("Name").Value == "Roof(3)");
        }

        [Fact]
        public void AParameterNamedWithAParenthesisIsDumped()
        {
            // The added line gives a column the parameter Load_(kN) with value 5. Its element name
            // becomes Load__x0028_kN_x0029_: the name's own underscore, then the escaped
            // parenthesis.
            XDocument result = DumpOf("<allColumns/>", "column C3 family=Concrete-Rectangular-Column type=400x400 at=0,19.68 base=Level1 top=Level2 material=C30 Load_(kN)=5");

            Assert.Equal("5", result.Descendants("Load__x0028_kN_x0029_").Single().Value);
        }

        // The result of one query on building.model with one more line.
        private static XDocument DumpOf(string query, string line)
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, "a_query.xml"), query);
            // The sample's lines are copied with the extra line added, so the shared sample file
            // is not changed.
            File.WriteAllLines(Path.Combine(dir, "a.model"), File.ReadAllLines(Sample("building.model").FileName).Concat(new[] { line }));
            Document doc = Host.BimHost.Load(Host.ModelFile.Read(Path.Combine(dir, "a.model"))).ActiveUIDocument.Document;

            new Dumper().Dump(doc, "afterSend", Path.Combine(dir, "dispatcher.xml"));

            // The directory, with its model, query and result files, is removed even when the
            // result cannot be loaded.
            try { return XDocument.Load(Path.Combine(dir, "a_result.xml")); }
            finally { Directory.Delete(dir, true); }
        }
    }
}
