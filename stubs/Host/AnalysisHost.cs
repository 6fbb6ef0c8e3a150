// The analysis program's part of the start: the model file read into the analysis-program stand-in,
// which becomes the running program that the modules attach to; the joint or RC member to edit opened
// and the objects picked as the user does before a module runs; the module started as the program
// starts it; the structure and the joints printed after the run.
using System;
using System.Linq;
using System.Reflection;
using RobotOM;

namespace Host
{
    public static class AnalysisHost
    {
        public static int Run(ModelFile model, Type start)
        {
            Load(model);
            bool result = start != null && Start(start);
            if (start != null)
                Console.WriteLine("result: " + result);
            Print();
            return result ? 0 : 1;
        }

        public static void Load(ModelFile model)
        {
            RobotApplicationClass.StopRunning(); // the model is read into a newly started program
            RobotHost.Start();
            foreach (ModelFile.Line line in model.Lines)
            {
                int number;
                int.TryParse(line.Name, out number);
                switch (line.Kind)
                {
                    case "node":
                        double[] at = line.Numbers("at");
                        RobotHost.AddNode(number, at[0], at[1], at[2]);
                        break;
                    case "section":
                        if (new RobotBarSectionDataClass().LoadFromDBase(line.Name) == 0)
                            Console.WriteLine("section " + line.Name + ": not in the program's section databases (the catalogue), its dimensions are 0");
                        SetPaths(RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, line.Name).Data, line);
                        break;
                    case "material":
                        SetPaths(RobotHost.AddLabel(IRobotLabelType.I_LT_MATERIAL, line.Name).Data, line);
                        break;
                    case "support":
                        RobotHost.AddLabel(IRobotLabelType.I_LT_SUPPORT, line.Name);
                        RobotHost.SetLabel(IRobotObjectType.I_OT_NODE, line["nodes"], IRobotLabelType.I_LT_SUPPORT, line.Name);
                        break;
                    case "bar":
                        double[] nodes = line.Numbers("nodes");
                        RobotHost.AddBar(number, (int)nodes[0], (int)nodes[1], line["section"], line["material"]);
                        break;
                    case "case":
                        RobotHost.AddCase(number, line["name"] ?? line.Name);
                        break;
                    case "joint":
                        AddJoint(line);
                        break;
                    case "rcmember":
                        object member = RobotHost.AddRCMember((IRobotProjectComponentType)Enum.Parse(typeof(IRobotProjectComponentType), line["type"]), line.Name, line["bars"]);
                        SetPaths(member, line);
                        if (member is IRConcrColumn)
                            SetColumn((IRConcrColumn)member, line, model);
                        if (member is bbm.RCBeamClass)
                            SetBeam((bbm.RCBeamClass)member, line, model);
                        break;
                    case "select":
                        RobotHost.Select((IRobotObjectType)Enum.Parse(typeof(IRobotObjectType), line.Name), line["list"]);
                        break;
                    default:
                        throw new FormatException("unknown kind of line: " + line.Kind);
                }
            }
        }

        /// <summary>A joint of the kind named by its class (RJointKneeClass ...), opened for editing when "open".</summary>
        public static void AddJoint(ModelFile.Line line)
        {
            int number = int.Parse(line.Name);
            object joint = Activator.CreateInstance(typeof(RobotHost).Assembly.GetType("RobotOM." + line["kind"], true));
            MethodInfo add = typeof(RobotHost).GetMethod("AddJoint").MakeGenericMethod(joint.GetType());
            IRJointConnectionType type = (IRJointConnectionType)Enum.Parse(typeof(IRJointConnectionType), line["type"] ?? "I_JCT_NONE");
            add.Invoke(null, new object[] { joint, number, type, (int)line.Number("node"), line.Numbers("bars").Select(b => (int)b).ToArray() });
            SetPaths(joint, line);
            if (line.Has("open"))
                RobotHost.OpenJoint(number);
        }

        /// <summary>
        /// An RC column's section (shape = its section type, dims = NAME:value,...), its steels (steel =
        /// longitudinal,transversal) and its bar standard file (norm, beside the model file).
        /// </summary>
        private static void SetColumn(IRConcrColumn column, ModelFile.Line line, ModelFile model)
        {
            if (line["shape"] != null)
                column.Geometry.Section = (IRConcrColumnSectionType)Enum.Parse(typeof(IRConcrColumnSectionType), line["shape"]);
            foreach (string dim in (line["dims"] ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] pair = dim.Split(':');
                column.Geometry.set_Dim((IRConcrColumnDimensionType)Enum.Parse(typeof(IRConcrColumnDimensionType), pair[0]), double.Parse(pair[1], System.Globalization.CultureInfo.InvariantCulture));
            }
            if (line["steel"] != null)
            {
                string[] steels = line["steel"].Split(',');
                ((butl.IRCSteel)column.Steel).set_SelectedName(butl.IRCSteelType.I_RCST_LONGITUDINAL, steels[0]);
                ((butl.IRCSteel)column.Steel).set_SelectedName(butl.IRCSteelType.I_RCST_TRANSVERSAL, steels[steels.Length - 1]);
            }
            if (line["norm"] != null)
                column.Steel.BarsDatabasePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(model.FileName), line["norm"]);
        }

        /// <summary>
        /// An RC beam's spans (spans = their clear lengths), its supports (supports = their widths, one
        /// more than the spans), the section of every span (dims = NAME:value,...), its steels (steel =
        /// longitudinal,transversal) and its bar standard file (norm, beside the model file).
        /// </summary>
        private static void SetBeam(bbm.RCBeamClass beam, ModelFile.Line line, ModelFile model)
        {
            double[] spans = line.Numbers("spans");
            double[] supports = line.Numbers("supports");
            beam.Geometry.SpanNumber = spans.Length;
            for (int i = 0; i < spans.Length; i++)
            {
                bbm.RCBeamSpanClass span = (bbm.RCBeamSpanClass)beam.Geometry.get_Span(i + 1);
                span.Length = spans[i];
                ((bbm.RCBeamSupportClass)span.LeftSupport).Width = supports[i];
                ((bbm.RCBeamSupportClass)span.RightSupport).Width = supports[i + 1];
                foreach (string dim in (line["dims"] ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] pair = dim.Split(':');
                    ((bbm.RCBeamSegmentClass)span.get_Segment(1)).set_Dim((IRConcrBeamSectionDimType)Enum.Parse(typeof(IRConcrBeamSectionDimType), pair[0]), double.Parse(pair[1], System.Globalization.CultureInfo.InvariantCulture));
                }
            }
            if (line["steel"] != null)
            {
                string[] steels = line["steel"].Split(',');
                ((butl.IRCSteel)beam.Steel).set_SelectedName(butl.IRCSteelType.I_RCST_LONGITUDINAL, steels[0]);
                ((butl.IRCSteel)beam.Steel).set_SelectedName(butl.IRCSteelType.I_RCST_TRANSVERSAL, steels[steels.Length - 1]);
            }
            if (line["norm"] != null)
                ((IRConcrBeam)beam).Steel.BarsDatabasePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(model.FileName), line["norm"]);
        }

        /// <summary>
        /// What the program holds besides in a label's data (a material's Type ...) or in a joint (its profiles,
        /// the bolts of its catalogue): a key that starts with a capital is a property path, as Profile.Section=...
        /// </summary>
        private static void SetPaths(object target, ModelFile.Line line)
        {
            foreach (var pair in line.Values.Where(v => char.IsUpper(v.Key[0])))
                SetPath(target, pair.Key, pair.Value);
        }

        /// <summary>
        /// Sets the property at the path (names joined by '.') of the object to the text: a list of names or
        /// values from a comma-separated text, an enumeration member by its name, else a number or a text.
        /// </summary>
        private static void SetPath(object owner, string path, string text)
        {
            string[] names = path.Split('.');
            for (int i = 0; i < names.Length - 1; i++)
                owner = owner.GetType().GetProperty(names[i]).GetValue(owner, null);
            PropertyInfo property = owner.GetType().GetProperty(names[names.Length - 1]);
            Type type = property.PropertyType;
            object value;
            if (type.IsAssignableFrom(typeof(RobotNamesArrayClass)))
            {
                RobotNamesArrayClass items = new RobotNamesArrayClass();
                foreach (string item in text.Split(','))
                    items.Set(items.Count + 1, item);
                value = items;
            }
            else if (type.IsAssignableFrom(typeof(RobotValuesArrayClass)))
            {
                RobotValuesArrayClass values = new RobotValuesArrayClass();
                foreach (string item in text.Split(','))
                    values.Set(values.Count + 1, double.Parse(item, System.Globalization.CultureInfo.InvariantCulture));
                value = values;
            }
            else if (type.IsEnum)
                value = Enum.Parse(type, text);
            else
                value = Convert.ChangeType(text, type, System.Globalization.CultureInfo.InvariantCulture);
            property.SetValue(owner, value, null);
        }

        /// <summary>A module's ExtensionModule.Run, as the program calls it.</summary>
        private static bool Start(Type start)
        {
            MethodInfo run = start.GetMethod("Run", Type.EmptyTypes);
            if (run == null)
            {
                Console.WriteLine(start.FullName + " has no start in the analysis program (no Run)");
                return false;
            }
            object module = Activator.CreateInstance(start);
            AutoOk.Arm(); // nobody at the screen: its modal windows are answered OK
            return (bool)run.Invoke(module, null);
        }

        private static void Print()
        {
            Console.WriteLine(RobotHost.Describe());
            RJointConnectionServerClass joints = (RJointConnectionServerClass)RobotHost.Application.Project.Connections;
            RobotNumbersArray numbers = joints.GetAllNumbers();
            for (int i = 1; i <= numbers.Count; i++)
            {
                int number = numbers.Get(i);
                object joint = joints.Get(number);
                Console.WriteLine("joint " + number + " " + joint.GetType().Name + ":");
                PrintProperties(joint, "  ", 0);
            }
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            for (int level = 1; level <= components.LevelCount; level++)
                foreach (IRobotProjectComponentType type in new[] { IRobotProjectComponentType.I_PCT_RCBEAM, IRobotProjectComponentType.I_PCT_RCCOLUMN, IRobotProjectComponentType.I_PCT_RCFOOT })
                {
                    IRobotCollection members = components.Get(type, components.GetLevelName(level));
                    for (int i = 1; i <= members.Count; i++)
                        PrintMember((RCMemberBase)((IRobotProjectComponent)members.Get(i)).Data);
                }
        }

        /// <summary>An RC member and its bars: kind, shape code, diameter, position, length and weight.</summary>
        private static void PrintMember(RCMemberBase member)
        {
            RCReinforcingBarsClass bars = (RCReinforcingBarsClass)((RCReinforcementClass)member.Reinforcement).Bars;
            Console.WriteLine("rc member " + member.Name + " " + member.GetType().Name + ": " + bars.Count + " bars");
            foreach (RCReinforcingBarClass bar in bars)
                Console.WriteLine(string.Format(System.Globalization.CultureInfo.InvariantCulture, "  {0} {1} shape '{2}' d={3} at ({4:0.###},{5:0.###},{6:0.###}) length {7:0.###} weight {8:0.###}",
                    bar.Type, bar.SubType, bar.ShapeCode, bar.Diameter, bar.Position.X, bar.Position.Y, bar.Position.Z, bar.Shape.Length, bar.Weight));
        }

        /// <summary>The properties of an object of the program, and those of the program's objects it holds (a joint's profiles ...), indented.</summary>
        private static void PrintProperties(object owner, string indent, int depth)
        {
            foreach (PropertyInfo property in owner.GetType().GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0))
            {
                object value;
                try { value = property.GetValue(owner, null); }
                catch (Exception e) { Console.WriteLine(indent + property.Name + " = (" + e.GetType().Name + ")"); continue; }
                Type type = value == null ? null : value.GetType();
                if (type != null && type.Namespace == "RobotOM" && type.GetProperty("Count") != null && type.GetMethod("Get") != null)
                {
                    int count = (int)type.GetProperty("Count").GetValue(value, null);
                    MethodInfo get = type.GetMethod("Get");
                    Console.WriteLine(indent + property.Name + " = [" + string.Join(", ", Enumerable.Range(1, count).Select(i => Convert.ToString(get.Invoke(value, new object[] { i }), System.Globalization.CultureInfo.InvariantCulture))) + "]");
                }
                else if (type != null && type.Namespace == "RobotOM" && type.IsClass && depth < 3)
                {
                    Console.WriteLine(indent + property.Name + ":");
                    PrintProperties(value, indent + "  ", depth + 1);
                }
                else
                    Console.WriteLine(indent + property.Name + " = " + Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
            }
        }
    }
}
