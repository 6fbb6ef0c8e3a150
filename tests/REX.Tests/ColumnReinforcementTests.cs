using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using Xunit;

namespace REX.Tests
{
    // 010, column reinforcement (issue 9), started as its host starts it (stubs/Host): the main form
    // is answered OK by the Host's auto-OK, then the host model is read back.
    public class ColumnReinforcementTests
    {
        private static ModelFile Sample(string name)
        {
            string dir = Path.GetDirectoryName(typeof(ColumnReinforcementTests).Assembly.Location);
            return ModelFile.Read(Path.Combine(dir, "..", "..", "..", "..", "stubs", "Host", "samples", name));
        }

        // (a) in the BIM host: on the selected concrete column its main form opens; OK creates the
        // column's Rebar elements, hosted by the column.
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
        }
    }
}
