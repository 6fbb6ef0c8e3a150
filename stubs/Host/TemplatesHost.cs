// 011's connection templates, a short example of the library as a connection of the steel detailing host uses
// it: the connection's parameter set (the model's "connection NAME" and "parameter INDEX type=... value=..."
// lines) goes through the library's accessor (RbcsAccessor.Create: the command line, the defaults, then the
// template control of the connection's window initialised with it); the user saves the values as a template
// under the name given (its save window), changes them, and chooses the template again in the control's list,
// which brings the saved values back. The values and the template files (in the host's data folder) are printed.
//
// Usage: Host templates <steel drawing model with connection/parameter lines> SOLRADEX.GardeTro.RbcsAccessor <template name>
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.SOLRADEX.StandIn;
using SOLRADEX.GardeTro;
using SOLRADEX.GardeTro.Resources.Dialogs;

namespace Host
{
    public static class TemplatesHost
    {
        /// <summary>A connection of the detailing host by its parameter set: its name and its parameters.</summary>
        private class ModelConnection : RbcsStructure
        {
            public string ConnectionName;
            public override string Name() { return ConnectionName; }
            public override bool CommandLine(bool isModify) { return true; }
            public override bool PreGenerate() { return true; }
        }

        public static int Run(ModelFile model, Type accessor, string[] args)
        {
            return SaveAndChoose(model, accessor, args.Length > 3 ? args[3] : "Template1") == null ? 1 : 0;
        }

        /// <summary>
        /// The connection of the model created through the accessor, its values saved as the named template (in
        /// the host's data folder, or the one given), changed, and the template chosen again; the connection
        /// after that, or null when the accessor creates none.
        /// </summary>
        public static RbcsStructure SaveAndChoose(ModelFile model, Type accessor, string name, string dataPath = null)
        {
            ModelFile drawing = new ModelFile();
            drawing.Lines.AddRange(model.Lines.Where(l => l.Kind != "connection" && l.Kind != "parameter"));
            DetailingHost h = DetailingStart.Load(drawing);
            if (dataPath != null)
                h.Database.DataPath = dataPath;
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            GardeTro.HideParameterEvents = false;
            ModelConnection connection = new ModelConnection { ConnectionName = model.Lines.First(l => l.Kind == "connection").Name };
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "parameter"))
            {
                RbcsParameter parameter = new RbcsParameter(int.Parse(line.Name), (RbcsParameterType)Enum.Parse(typeof(RbcsParameterType), line["type"]));
                parameter.TextValue = line["value"];
                connection.Parameters.Add(parameter);
            }
            // the connection's window with the template control on it
            Form page = new Form();
            RbcsTemplatCtr templates = new RbcsTemplatCtr();
            page.Controls.Add(templates);
            page.Show();
            if (!((RbcsAccessor)Activator.CreateInstance(accessor, connection)).Create())
                return null;
            Console.WriteLine("values: " + Values(connection));

            // the user saves the values as a template: types its name in the save window and presses OK
            AutoOk.Answer = form => { foreach (Control box in form.Controls.Find("m_txt0", true)) box.Text = name; };
            AutoOk.Arm();
            templates.btnSaveAsTmpl.PerformClick();
            AutoOk.Answer = null;
            Console.WriteLine("templates: " + string.Join(", ", templates.cmbTmpl.Items.Cast<object>()));
            // changes the values, then chooses the template again in the list; the desktop framework's list-only
            // combo box raises TextChanged on a new choice, Mono's does not: raised here as the framework does
            foreach (RbcsParameter parameter in connection.Parameters)
                parameter.TextValue = parameter.PType == RbcsParameterType.Bool ? (!bool.Parse(parameter.TextValue)).ToString() : "0";
            Console.WriteLine("changed: " + Values(connection));
            templates.cmbTmpl.SelectedIndex = -1;
            templates.cmbTmpl.SelectedItem = name;
            typeof(Control).GetMethod("OnTextChanged", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(templates.cmbTmpl, new object[] { EventArgs.Empty });
            Console.WriteLine("template " + name + ": " + Values(connection));
            page.Close();
            foreach (string file in new[] { "ConTemplate.xml", "Usr" + connection.ConnectionName + ".xml" }.Select(f => Path.Combine(h.Database.DataPath, f)).Where(File.Exists))
                Console.WriteLine("file " + file);
            return connection;
        }

        private static string Values(RbcsStructure connection)
        {
            return string.Join(" ", connection.Parameters.Cast<RbcsParameter>().Select((p, i) => i + "=" + p.TextValue));
        }
    }
}
