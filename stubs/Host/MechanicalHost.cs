// The mechanical CAD host's part of the start: the model file's frame read into the mechanical CAD host's
// stand-in (stubs/Inventor) as the frame of its active document; the analysis program's stand-in running, with
// what the file's "robot." lines put in its open model; the frame-transfer module started as a host starts it;
// the user played on its windows (the job chosen on the main window, Apply, the options ticked and OK, the file
// picked, the log read and closed, the main window closed); the analysis program's structure printed after.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.REX.Common;
using RobotOM;

namespace Host
{
    public static class MechanicalHost
    {
        private static readonly string[] Jobs = { "import", "update", "save", "load" };

        private static string job;
        private static string transferFile;
        private static bool applied;
        private static bool busy;
        private static Timer timer;
        private static readonly HashSet<Form> answered = new HashSet<Form>();

        /// <summary>
        /// Runs one job: import (the frame sent to the analysis program as a new model), update (merged into
        /// its open model), save (written to the analysis program's file beside the document) or load (that
        /// file read into the analysis program).
        /// </summary>
        public static int Run(ModelFile model, Type start, string[] args)
        {
            return Run(model, start, args.Length > 3 ? args[3] : "import", Path.GetFileNameWithoutExtension(args[1]));
        }

        /// <summary>One job on the frame of the model, in a document of the name.</summary>
        public static int Run(ModelFile model, Type start, string jobName, string name)
        {
            job = jobName.ToLowerInvariant();
            if (!Jobs.Contains(job))
            {
                Console.WriteLine("unknown job: " + job + " (" + string.Join("|", Jobs) + ")");
                return 2;
            }
            if (job == "save" && start != null && start.GetMethod("Run", Type.EmptyTypes) != null)
            {
                // started with Run(), the module plays another host, where the file is loaded, not saved
                Console.WriteLine("the save job is the mechanical CAD host's: start the application (REX.DInventor2Robot.Application)");
                return 2;
            }
            applied = false;
            busy = false;
            Process program = null;
            try
            {
                // the merge into the open model is offered only while a process of the analysis program runs
                if (job == "update")
                    program = StartProgramProcess();
                answered.Clear();
                Load(model, name);
                if (job == "load" && !File.Exists(transferFile))
                {
                    Console.WriteLine("no file " + transferFile + " to load: run the save job first");
                    return 1;
                }
                // a save writes the file anew: one left from an earlier run does not count
                if (job == "save" && File.Exists(transferFile))
                    File.Delete(transferFile);
                bool result = start != null && Start(start);
                if (start != null)
                    Console.WriteLine("result: " + result);
                Print();
                if (job == "save")
                    Console.WriteLine(File.Exists(transferFile) ? "file " + transferFile + ":" + Environment.NewLine + File.ReadAllText(transferFile).TrimEnd() : "no file " + transferFile + " written");
                return result ? 0 : 1;
            }
            finally
            {
                if (timer != null)
                    timer.Stop();
                if (program != null && !program.HasExited)
                    program.Kill();
            }
        }

        /// <summary>
        /// The analysis program's model (the "robot." lines, as AnalysisHost reads them) and the mechanical
        /// CAD host's document with the frame of the other lines.
        /// </summary>
        /// <summary>The file of the analysis program that the save job writes and the load job reads.</summary>
        public static string TransferFile
        {
            get { return transferFile; }
        }

        public static Inventor.Document Load(ModelFile model, string name)
        {
            ModelFile analysis = new ModelFile();
            analysis.Lines.AddRange(model.Lines.Where(l => l.Kind.StartsWith("robot.")).Select(l => new ModelFile.Line { Kind = l.Kind.Substring(6), Name = l.Name, Values = l.Values }));
            AnalysisHost.Load(analysis);

            Inventor.Application cad = new Inventor.Application();
            ModelFile.Line documentLine = model.Lines.FirstOrDefault(l => l.Kind == "document");
            string document = documentLine != null ? Path.GetFullPath(documentLine.Name) : Path.Combine(Path.Combine(Path.GetTempPath(), "rex-inventor"), name + ".iam");
            Directory.CreateDirectory(Path.GetDirectoryName(document));
            cad.ActiveDocument = new Inventor.Document(document);
            transferFile = Path.ChangeExtension(document, ".rtd");
            Inventor.FrameModel frame = cad.ActiveDocument.Frame;
            Dictionary<string, Inventor.FrameLoadCase> cases = new Dictionary<string, Inventor.FrameLoadCase>();
            foreach (ModelFile.Line line in model.Lines.Where(l => !l.Kind.StartsWith("robot.")))
            {
                int number;
                int.TryParse(line.Name, out number);
                switch (line.Kind)
                {
                    case "document":
                        break;
                    case "material":
                        frame.Add(new Inventor.FrameMaterial(line.Name, line.Number("E"), line.Number("G"), line.Number("density")));
                        break;
                    case "section":
                        frame.Add(new Inventor.FrameSection(line.Name, line.Number("A"), line.Number("Iy"), line.Number("Iz"), line.Number("J")));
                        break;
                    case "node":
                        double[] at = line.Numbers("at");
                        frame.Add(new Inventor.FrameNode(number, at[0], at[1], at[2]));
                        break;
                    case "member":
                        double[] nodes = line.Numbers("nodes");
                        frame.Add(new Inventor.FrameMember(number, (int)nodes[0], (int)nodes[1], line["section"], line["material"], line.Number("rotation")));
                        break;
                    case "support":
                        string dofs = line["fixed"] ?? "111111";
                        bool[] f = dofs.Select(c => c == '1').ToArray();
                        frame.Add(new Inventor.FrameSupport(number, f[0], f[1], f[2], f[3], f[4], f[5]));
                        break;
                    case "case":
                        cases.Add(line.Name, new Inventor.FrameLoadCase(line.Name));
                        break;
                    case "load":
                        if (line.Has("member"))
                        {
                            double[] q = line.Numbers("q");
                            cases[line.Name].MemberLoads.Add(new Inventor.FrameMemberLoad((int)line.Number("member"), q[0], q[1], q[2]));
                        }
                        else
                        {
                            double[] v = line.Numbers("f");
                            cases[line.Name].NodalLoads.Add(new Inventor.FrameNodalLoad((int)line.Number("node"), v[0], v[1], v[2], v[3], v[4], v[5]));
                        }
                        break;
                    default:
                        throw new FormatException("unknown kind of line: " + line.Kind);
                }
            }
            // a case is added with its loads: the frame checks what they load
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "case"))
                frame.Add(cases[line.Name]);
            Console.WriteLine("mechanical CAD host: document " + document + ", nodes " + frame.Nodes.Count + ", members " + frame.Members.Count + ", load cases " + frame.LoadCases.Count);
            return cad.ActiveDocument;
        }

        /// <summary>
        /// A process named as the analysis program's, which the module looks for by name before it offers the
        /// merge: the stand-in lives in this process, so a copy of the system's sleep command under that name
        /// stands for it while the run lasts (this start only, never the program).
        /// </summary>
        private static Process StartProgramProcess()
        {
            string dir = Path.Combine(Path.Combine(Path.GetTempPath(), "rex-inventor"), "program");
            string path = Path.Combine(dir, "Robot");
            Directory.CreateDirectory(dir);
            if (!File.Exists(path))
            {
                File.Copy("/bin/sleep", path);
                Process.Start("chmod", "+x " + path).WaitForExit();
            }
            Process process = Process.Start(path, "600");
            for (int i = 0; i < 50 && Process.GetProcessesByName("Robot").Length == 0; i++)
                System.Threading.Thread.Sleep(100);
            return process;
        }

        /// <summary>
        /// The module as a host starts it: a start with Run() is called; an application (Create/Show) gets the
        /// mechanical CAD host's context, the product that host declares itself as. The main window is modeless:
        /// the host's message loop runs until the user has closed it.
        /// </summary>
        private static bool Start(Type start)
        {
            AutoOk.Disarm(); // this user answers the windows, not the Host's auto-OK of another start
            timer = new Timer { Interval = 200 };
            timer.Tick += OnTick;
            timer.Start();
            object module = Activator.CreateInstance(start);
            bool started;
            MethodInfo run = start.GetMethod("Run", Type.EmptyTypes);
            if (run != null)
                started = (bool)run.Invoke(module, null);
            else
            {
                REXContext context = new REXContext();
                context.Control.Mode = REXMode.Default;
                context.Control.ControlMode = REXControlMode.Normal;
                context.Product.Type = REXInterfaceType.Inventor;
                started = new REXEnvironment().LoadEngine(ref context)
                    && (bool)start.GetMethod("Create", new[] { typeof(REXContext).MakeByRefType() }).Invoke(module, new object[] { context })
                    && (bool)start.GetMethod("Show", Type.EmptyTypes).Invoke(module, null);
            }
            if (started)
                Application.Run();
            return started && applied;
        }

        /// <summary>The user at the screen: answers the window on top.</summary>
        private static void OnTick(object sender, EventArgs e)
        {
            List<Form> forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
            Form mainForm = forms.FirstOrDefault(f => f.GetType().Name == "MainForm");
            foreach (Form form in forms.Where(f => f != mainForm).Reverse())
            {
                if (form.GetType().Name == "ParamsForm")
                {
                    foreach (CheckBox box in All(form).OfType<CheckBox>())
                        box.Checked = true;
                    Console.WriteLine("options: " + string.Join(", ", All(form).OfType<CheckBox>().Select(b => "'" + b.Text + "' ticked")) + "; OK");
                    Find<Button>(form, "ButtonOK").PerformClick();
                    return;
                }
                Button open = All(form).OfType<Button>().FirstOrDefault(b => b.Visible && b.Text.Replace("&", "") == "Open");
                if (open != null && All(form).OfType<ComboBox>().Any() && answered.Add(form))
                {
                    // the file dialog: the name typed where the file name goes, then Open
                    Console.WriteLine("file dialog '" + form.Text + "': " + transferFile + ", Open");
                    ComboBox name = All(form).OfType<ComboBox>().FirstOrDefault(c => c.Visible && c.DropDownStyle == ComboBoxStyle.DropDown);
                    name.Text = transferFile;
                    open.PerformClick();
                    return;
                }
                // the log, a message: read, then closed
                Console.WriteLine("window '" + form.Text + "':");
                foreach (ListView list in All(form).OfType<ListView>())
                    foreach (ListViewItem item in list.Items)
                        Console.WriteLine("  " + string.Join(": ", item.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).Where(s => s.Length > 0)));
                foreach (Label label in All(form).OfType<Label>().Where(l => l.Visible && l.Text.Length > 0))
                    Console.WriteLine("  " + label.Text);
                form.Close();
                return;
            }
            if (mainForm == null || busy)
                return;
            if (applied)
            {
                Console.WriteLine("main window closed");
                busy = true;
                Find<Button>(mainForm, "ButtonClose").PerformClick();
                Application.ExitThread();
                return;
            }
            bool viaFile = job == "save" || job == "load";
            RadioButton mode = Find<RadioButton>(mainForm, viaFile ? "radioButton2" : "radioButton1");
            RadioButton target = Find<RadioButton>(mainForm, job == "update" ? "radioButton4" : "radioButton3");
            Button apply = Find<Button>(mainForm, "ButtonApply");
            if (!mode.Enabled || !target.Enabled || !apply.Enabled)
            {
                Console.WriteLine("the job cannot be chosen: '" + mode.Text + "' enabled " + mode.Enabled + ", '" + target.Text + "' enabled " + target.Enabled + ", Apply enabled " + apply.Enabled);
                applied = false;
                busy = true;
                Find<Button>(mainForm, "ButtonClose").PerformClick();
                Application.ExitThread();
                return;
            }
            mode.Checked = true;
            target.Checked = true;
            Console.WriteLine("chosen: '" + mode.Text + "', '" + target.Text + "'; Apply");
            busy = true;
            // clicked from the message loop, so that this tick ends and ticks come in the windows of the run
            mainForm.BeginInvoke((Action)delegate
            {
                try
                {
                    apply.PerformClick();
                }
                catch (Exception ex)
                {
                    // what the desktop shows in its error window (as AutoOk reports it); the run has ended there
                    Console.Error.WriteLine("Exception on Apply of " + mainForm.GetType().Name + ": " + ex);
                    Console.WriteLine("the run failed: " + ex.GetBaseException().Message + "; main window closed");
                    Find<Button>(mainForm, "ButtonClose").PerformClick();
                    Application.ExitThread();
                    return;
                }
                applied = true;
                busy = false;
            });
        }

        private static T Find<T>(Control parent, string name) where T : Control
        {
            return All(parent).OfType<T>().First(c => c.Name == name);
        }

        private static IEnumerable<Control> All(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control inner in All(child))
                    yield return inner;
            }
        }

        /// <summary>The analysis program's structure: nodes with their supports, bars with their labels, their sections' properties, load cases with their records.</summary>
        public static void Print()
        {
            Console.WriteLine("analysis program: " + RobotHost.Describe());
            RobotStructure structure = RobotHost.Structure;
            IRobotCollection nodes = structure.Nodes.GetAll();
            for (int i = 1; i <= nodes.Count; i++)
            {
                RobotNodeClass node = (RobotNodeClass)nodes.Get(i);
                string support = node.GetLabelName(IRobotLabelType.I_LT_SUPPORT);
                Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "node {0} at={1},{2},{3}{4}", node.Number, node.X, node.Y, node.Z, string.IsNullOrEmpty(support) ? "" : " support=" + support));
            }
            IRobotCollection bars = structure.Bars.GetAll();
            for (int i = 1; i <= bars.Count; i++)
            {
                RobotBarClass bar = (RobotBarClass)bars.Get(i);
                Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "bar {0} nodes={1},{2} section={3} material={4} gamma={5:0.###}", bar.Number, bar.StartNode, bar.EndNode,
                    bar.GetLabelName(IRobotLabelType.I_LT_BAR_SECTION), bar.GetLabelName(IRobotLabelType.I_LT_MATERIAL), bar.Gamma));
            }
            HashSet<string> sections = new HashSet<string>();
            for (int i = 1; i <= bars.Count; i++)
            {
                IRobotLabel label = ((RobotBarClass)bars.Get(i)).GetLabel(IRobotLabelType.I_LT_BAR_SECTION);
                RobotBarSectionDataClass data = label == null ? null : label.Data as RobotBarSectionDataClass;
                if (data != null && sections.Add(label.Name))
                    Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "section {0} A={1} Iy={2} Iz={3} J={4}", label.Name, data.GetValue(IRobotBarSectionDataValue.I_BSDV_AX),
                        data.GetValue(IRobotBarSectionDataValue.I_BSDV_IY), data.GetValue(IRobotBarSectionDataValue.I_BSDV_IZ), data.GetValue(IRobotBarSectionDataValue.I_BSDV_IX)));
            }
            RobotCaseServerClass cases = (RobotCaseServerClass)structure.Cases;
            for (int number = 1; number < cases.FreeNumber; number++)
            {
                RobotSimpleCaseClass simple = cases.Get(number) as RobotSimpleCaseClass;
                if (simple == null)
                    continue;
                Console.WriteLine("case " + simple.Number + " " + simple.Name + ": load records " + simple.Records.Count);
                for (int i = 1; i <= simple.Records.Count; i++)
                {
                    RobotLoadRecord record = (RobotLoadRecord)simple.Records.Get(i);
                    Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "  {0} on {1}: {2}", record.Type, string.Join(",", Enumerable.Range(1, record.Objects.Count).Select(k => record.Objects.Get(k))),
                        string.Join(",", Enumerable.Range(0, 6).Select(k => record.GetValue(k).ToString(CultureInfo.InvariantCulture)))));
                }
            }
        }
    }
}
