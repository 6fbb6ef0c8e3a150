// The model exchange between the BIM host and the analysis program (016) from the start console: the BIM
// host with the model file, the job named on the command line (send, sendfile, update, updatefile) picked in
// the exchange's first window as the user picks it there, a file job's file name typed into the file window,
// the other windows answered OK, with the analysis program running. An update first sends the model the
// same way (live, or to the file), as the user does before updating from the analysis program.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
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
            UIApplication ui = BimHost.Load(model);
            Document doc = ui.ActiveUIDocument.Document;
            Dictionary<Element, string> before = doc.AllElements.ToDictionary(e => e, BimHost.Describe);

            Result result = Result.Failed;
            if (command != null)
            {
                RobotOM.RobotHost.Start(); // the analysis program running
                InstallSections();
                if (update)
                    Console.WriteLine((toFile ? "sendfile: " : "send: ") + Execute(command, ui, false, toFile, file));
                result = Execute(command, ui, update, toFile, file);
                Console.WriteLine(job + ": " + result);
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
        /// The section databases installed with the analysis program: the catalogue's rolled profiles as the
        /// content generator ships them (its Sections.xml), each database under its name ("EURO"); the shapes
        /// the program has a code for (I, T) with their height, width and thicknesses (m).
        /// </summary>
        public static void InstallSections()
        {
            XDocument catalogue;
            using (Stream stream = typeof(REX.ContentGenerator.Converters.REXFamilyConverter).Assembly.GetManifestResourceStream("REX.ContentGenerator.Data.Sections.xml"))
                catalogue = XDocument.Load(stream);
            foreach (XElement database in catalogue.Root.Elements("Database"))
                foreach (XElement section in database.Elements("Section").Where(e => (string)e.Attribute("Shape") == "I" || (string)e.Attribute("Shape") == "T"))
                {
                    RobotOM.RobotBarSectionData data = RobotOM.RobotHost.AddDatabaseSection((string)database.Attribute("Name"), (string)section.Attribute("Name"));
                    data.ShapeType = (string)section.Attribute("Shape") == "I" ? RobotOM.IRobotBarSectionShapeType.I_BSST_IPE : RobotOM.IRobotBarSectionShapeType.I_BSST_TEE;
                    data.SetValue(RobotOM.IRobotBarSectionDataValue.I_BSDV_H, (double)section.Attribute("h"));
                    data.SetValue(RobotOM.IRobotBarSectionDataValue.I_BSDV_B, (double)section.Attribute("b"));
                    data.SetValue(RobotOM.IRobotBarSectionDataValue.I_BSDV_TF, (double)section.Attribute("tf"));
                    data.SetValue(RobotOM.IRobotBarSectionDataValue.I_BSDV_TW, (double)section.Attribute("tw"));
                }
        }

        /// <summary>The structure in the analysis program: its nodes, its bars with their section (and the section's material) and material, its panels.</summary>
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
            Console.WriteLine("analysis panels " + structure.Objects.GetAll().Count);
        }

        private static Result Execute(Type command, UIApplication ui, bool update, bool toFile, string file)
        {
            AutoOk.Answer = form => Fill(form, update, toFile, file);
            try
            {
                string message = "";
                return BimHost.Execute((IExternalCommand)Activator.CreateInstance(command), ui, ref message);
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
