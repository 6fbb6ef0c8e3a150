// The model exchange between the BIM host and the analysis program (016) from the start console: the BIM
// host with the model file, the job named on the command line (send, sendfile, update, updatefile) picked in
// the exchange's first window as the user picks it there, a file job's file name typed into the file window,
// the other windows answered OK, with the analysis program running. An update first sends the model the
// same way (live, or to the file), as the user does before updating from the analysis program; then the
// user's edit there (the model file's "robot." lines) is made in the program's model, or in the file, and
// what the update changed in the BIM model (locations, level elevations, types, materials) is printed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Form = System.Windows.Forms.Form;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Host
{
    public static class ExchangeHost
    {
        public static int Run(ModelFile model, Type command, string[] args)
        {
            string job = args.Length > 3 ? args[3].ToLowerInvariant() : "send";
            string file = args.Length > 4 ? Path.GetFullPath(args[4]) : null;
            bool update = job.StartsWith("update"), toFile = job.EndsWith("file");
            ModelFile building = new ModelFile { FileName = model.FileName };
            building.Lines.AddRange(model.Lines.Where(l => !l.Kind.StartsWith("robot.")));
            UIApplication ui = BimHost.Load(building);
            Document doc = ui.ActiveUIDocument.Document;
            Dictionary<Element, string> before = doc.AllElements.ToDictionary(e => e, BimHost.Describe);

            Result result = Result.Failed;
            if (command != null)
            {
                RobotOM.RobotHost.Start(); // the analysis program running, with its section databases installed
                Dictionary<Element, string> sent = null;
                if (update)
                {
                    Result sending = Execute(command, ui, false, toFile, file);
                    Console.WriteLine((toFile ? "sendfile: " : "send: ") + sending);
                    if (sending == Result.Succeeded)
                        Edit(model.Lines.Where(l => l.Kind.StartsWith("robot.")).ToList(), toFile ? file : null);
                    sent = doc.AllElements.ToDictionary(e => e, Placement);
                }
                result = Execute(command, ui, update, toFile, file);
                Console.WriteLine(job + ": " + result);
                if (sent != null)
                    foreach (Element element in doc.AllElements)
                    {
                        string now = Placement(element), was;
                        if (!sent.TryGetValue(element, out was))
                            Console.WriteLine("updated: " + element.GetType().Name + " " + element.Id + " '" + element.Name + "' new: " + now);
                        else if (was != now)
                            Console.WriteLine("updated: " + element.GetType().Name + " " + element.Id + " '" + element.Name + "' " + was + " -> " + now);
                    }
            }
            foreach (Element element in doc.AllElements)
            {
                string now = BimHost.Describe(element), was;
                Console.WriteLine((!before.TryGetValue(element, out was) ? "added:   " : was != now ? "changed: " : "         ") + now);
            }
            if (command != null)
                PrintAnalysisModel(RobotOM.RobotHost.Structure);
            return result == Result.Failed ? 1 : 0;
        }

        /// <summary>
        /// The user's edit in the analysis program between the send and the update: the "robot." lines, in the
        /// analysis program's model format, made in the running program's model, or in the file (opened, edited
        /// and saved). "node N at=x,y,z" moves node N; "bar N section=NAME material=NAME" gives bar N another
        /// section or material (a label of the program); "storey NAME level=z height=h" sets a storey (m).
        /// </summary>
        private static void Edit(List<ModelFile.Line> lines, string file)
        {
            if (lines.Count == 0)
                return;
            RobotOM.RobotApplicationClass robot = RobotOM.RobotHost.Application;
            if (file != null)
                robot.Project.Open(file);
            RobotOM.RobotStructure structure = robot.Project.Structure;
            foreach (ModelFile.Line line in lines)
            {
                int number;
                int.TryParse(line.Name, out number);
                switch (line.Kind.Substring("robot.".Length))
                {
                    case "node":
                        double[] at = line.Numbers("at");
                        RobotOM.RobotNode node = structure.Nodes.Get(number);
                        node.X = at[0];
                        node.Y = at[1];
                        node.Z = at[2];
                        break;
                    case "bar":
                        RobotOM.RobotBar bar = structure.Bars.Get(number);
                        if (line["section"] != null && !structure.Labels.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, line["section"]))
                            structure.Labels.Store(structure.Labels.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, line["section"])); // from the catalogue, as the program makes it
                        if (line["section"] != null)
                            bar.SetLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, line["section"]);
                        if (line["material"] != null)
                            bar.SetLabel(RobotOM.IRobotLabelType.I_LT_MATERIAL, line["material"]);
                        break;
                    case "storey":
                        for (int i = 1; i <= structure.Storeys.Count; i++)
                        {
                            RobotOM.RobotStorey storey = structure.Storeys.Get(i);
                            if (storey.Name != line.Name)
                                continue;
                            storey.Level = line.Number("level", storey.Level);
                            storey.Height = line.Number("height", storey.Height);
                        }
                        break;
                    default:
                        throw new FormatException("unknown kind of edit in the analysis program: " + line.Kind);
                }
                Console.WriteLine("edited in the analysis program: " + line.Kind.Substring("robot.".Length) + " " + line.Name);
            }
            if (file != null)
                robot.Project.SaveAs(file);
        }

        /// <summary>Where an element stands and what it is made of: its location, a level's elevation, its type and material.</summary>
        private static string Placement(Element element)
        {
            List<string> parts = new List<string>();
            if (element is Level)
                parts.Add("elevation " + Number(((Level)element).Elevation));
            if (element.Location is LocationPoint)
                parts.Add("at " + Point(((LocationPoint)element.Location).Point));
            if (element.Location is LocationCurve)
                parts.Add("from " + Point(((LocationCurve)element.Location).Curve.EndPoint(0)) + " to " + Point(((LocationCurve)element.Location).Curve.EndPoint(1)));
            if (element.ObjectType != null)
                parts.Add("type '" + element.ObjectType.Name + "'");
            Parameter material = element.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
            if (material != null)
                parts.Add("material '" + material.AsValueString() + "'");
            return string.Join(", ", parts);
        }

        private static string Point(XYZ point) { return Number(point.X) + "," + Number(point.Y) + "," + Number(point.Z); }

        private static string Number(double value) { return Math.Round(value, 3).ToString(System.Globalization.CultureInfo.InvariantCulture); }

        /// <summary>The structure in the analysis program: its nodes, its bars with their section (and the section's material) and material, its panels with their thickness, its materials and storeys.</summary>
        private static void PrintAnalysisModel(RobotOM.RobotStructure structure)
        {
            RobotOM.IRobotCollection nodes = structure.Nodes.GetAll();
            for (int i = 1; i <= nodes.Count; i++)
            {
                RobotOM.RobotNode node = (RobotOM.RobotNode)nodes.Get(i);
                Console.WriteLine("analysis node " + node.Number + " " + node.X + "," + node.Y + "," + node.Z);
            }
            RobotOM.IRobotCollection bars = structure.Bars.GetAll();
            for (int i = 1; i <= bars.Count; i++)
            {
                RobotOM.RobotBar bar = (RobotOM.RobotBar)bars.Get(i);
                RobotOM.RobotLabel section = structure.Labels.Get(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, bar.GetLabelName(RobotOM.IRobotLabelType.I_LT_BAR_SECTION));
                Console.WriteLine("analysis bar " + bar.Number + " " + bar.StartNode + "-" + bar.EndNode + " section '" + bar.GetLabelName(RobotOM.IRobotLabelType.I_LT_BAR_SECTION) + "'"
                    + (section == null ? "" : " of '" + ((RobotOM.RobotBarSectionData)section.Data).MaterialName + "'") + " material '" + bar.GetLabelName(RobotOM.IRobotLabelType.I_LT_MATERIAL) + "'");
            }
            RobotOM.IRobotCollection panels = structure.Objects.GetAll();
            for (int i = 1; i <= panels.Count; i++)
            {
                RobotOM.RobotObjObject panel = (RobotOM.RobotObjObject)panels.Get(i);
                string thickness = panel.Main.Attribs.HasLabel(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS) != 0 ? panel.Main.Attribs.GetLabelName(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS) : "";
                RobotOM.RobotLabel label = thickness == "" ? null : structure.Labels.Get(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS, thickness);
                Console.WriteLine("analysis panel " + panel.Number + " thickness '" + thickness + "'" + (label == null ? "" : " " + ((RobotOM.RobotThicknessHomoData)((RobotOM.RobotThicknessData)label.Data).Data).ThickConst + " m of '" + ((RobotOM.RobotThicknessData)label.Data).MaterialName + "'"));
            }
            RobotOM.RobotNamesArray materials = structure.Labels.GetAvailableNames(RobotOM.IRobotLabelType.I_LT_MATERIAL);
            for (int i = 1; i <= materials.Count; i++)
            {
                RobotOM.RobotMaterialData material = (RobotOM.RobotMaterialData)structure.Labels.Get(RobotOM.IRobotLabelType.I_LT_MATERIAL, materials.Get(i)).Data;
                Console.WriteLine("analysis material '" + material.Name + "' " + material.Type + " E " + material.E + " NU " + material.NU + " RO " + material.RO + " RE " + material.RE);
            }
            for (int i = 1; i <= structure.Storeys.Count; i++)
                Console.WriteLine("analysis storey '" + structure.Storeys.Get(i).Name + "' level " + structure.Storeys.Get(i).Level + " height " + structure.Storeys.Get(i).Height);
        }

        private static Result Execute(Type command, UIApplication ui, bool update, bool toFile, string file)
        {
            AutoOk.Answer = form => Fill(form, update, toFile, file);
            try
            {
                string message = "";
                Result result = BimHost.Execute((IExternalCommand)Activator.CreateInstance(command), ui, ref message);
                if (result == Result.Failed && !string.IsNullOrEmpty(message))
                    Console.WriteLine("the BIM host reports: " + message); // the failed command's message, as the host shows it
                return result;
            }
            finally
            {
                AutoOk.Answer = null;
            }
        }

        /// <summary>The job in the exchange's first window; the file name in a file window (its editable name box).</summary>
        private static void Fill(Form form, bool update, bool toFile, string file)
        {
            Control[] send = form.Controls.Find("RadioButtonSend", true), updating = form.Controls.Find("RadioButtonUpdate", true), useFile = form.Controls.Find("CheckBoxUseFile", true);
            if (send.Length > 0 && updating.Length > 0 && useFile.Length > 0)
            {
                ((RadioButton)(update ? updating[0] : send[0])).Checked = true;
                ((CheckBox)useFile[0]).Checked = toFile;
            }
            else if (file != null)
            {
                ComboBox name = AllControls(form).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown);
                if (name != null)
                    name.Text = file;
                // a name that is not there goes to the module, whose own check tells the user so: the open
                // window's check would keep the window open, which is pressed once
                System.Reflection.FieldInfo owner = form.GetType().GetField("owner", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                FileDialog dialog = owner == null ? null : owner.GetValue(form) as FileDialog;
                if (dialog is OpenFileDialog && !File.Exists(file))
                    ((OpenFileDialog)dialog).CheckFileExists = false;
                // the typed name's folder is there: Mono's window checks the folder it shows instead (the
                // Desktop, in a home that has none), and would stay open with the name typed
                if (dialog != null && Directory.Exists(Path.GetDirectoryName(file)))
                    dialog.CheckPathExists = false;
            }
        }

        private static IEnumerable<Control> AllControls(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control inner in AllControls(child))
                    yield return inner;
            }
        }
    }
}
