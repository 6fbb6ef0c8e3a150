using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Host;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // The texts that the modules show or compare, read from their resource sets.
    public class ModuleTextTests
    {
        // 022's "none" hook entry has a label of its own, so it no longer matches the empty default
        // key: the stirrups of beam.model get the module's default hook, Stirrup-135, at both ends.
        [Fact]
        public void BeamStirrupsGetTheDefaultHook()
        {
            UIApplication ui = BimHost.Load(Sample("beam.model"));
            string message = "";

            BimHost.Execute(new REX.DReinfBeam.DirectRevitAccess(), ui, ref message);

            Rebar[] stirrups = ui.ActiveUIDocument.Document.AllElements.OfType<Rebar>().Where(r => r.Style == RebarStyle.StirrupTie).ToArray();
            Assert.NotEmpty(stirrups);
            Assert.All(stirrups, r => Assert.Equal("Stirrup-135", r.StartHook?.Name));
            Assert.All(stirrups, r => Assert.Equal("Stirrup-135", r.EndHook?.Name));
        }

        // 010 run on a beam shows its own message for a selection that holds no column.
        [Fact]
        public void ColumnModuleNamesAWrongSelection()
        {
            ModelFile model = Sample("building.model");
            foreach (ModelFile.Line line in model.Lines)
                line.Values.Remove("selected");
            model.Lines.Single(l => l.Name == "B1").Values["selected"] = null;
            UIApplication ui = BimHost.Load(model);
            List<string> shown = new List<string>();
            AutoOk.Answer = form => shown.Add(MessageText(form));
            string message = "";
            try
            {
                BimHost.Execute(new REX.DReinfColumn.DirectRevitAccess(), ui, ref message);
            }
            finally
            {
                AutoOk.Answer = null;
            }

            Assert.Contains("The selected element is not a column.", shown);
        }

        // the text of a message box (Mono keeps it in a field of its window), or the window's title
        private static string MessageText(Form form)
        {
            FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            return text != null ? (string)text.GetValue(form) : form.Text;
        }
    }
}
