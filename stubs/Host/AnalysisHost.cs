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
                        RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, line.Name);
                        break;
                    case "material":
                        RobotHost.AddLabel(IRobotLabelType.I_LT_MATERIAL, line.Name);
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
                        // a joint of the kind named by its class (RJointKneeClass ...), opened for editing when "open"
                        object joint = Activator.CreateInstance(typeof(RobotHost).Assembly.GetType("RobotOM." + line["kind"], true));
                        MethodInfo add = typeof(RobotHost).GetMethod("AddJoint").MakeGenericMethod(joint.GetType());
                        IRJointConnectionType type = (IRJointConnectionType)Enum.Parse(typeof(IRJointConnectionType), line["type"] ?? "I_JCT_NONE");
                        add.Invoke(null, new object[] { joint, number, type, (int)line.Number("node"), line.Numbers("bars").Select(b => (int)b).ToArray() });
                        if (line.Has("open"))
                            RobotHost.OpenJoint(number);
                        break;
                    case "rcmember":
                        RobotHost.AddRCMember((IRobotProjectComponentType)Enum.Parse(typeof(IRobotProjectComponentType), line["type"]), line.Name, line["bars"]);
                        break;
                    case "select":
                        RobotHost.Select((IRobotObjectType)Enum.Parse(typeof(IRobotObjectType), line.Name), line["list"]);
                        break;
                    default:
                        throw new FormatException("unknown kind of line: " + line.Kind);
                }
            }
        }

        /// <summary>A module's ExtensionModule.Run, as the program calls it.</summary>
        private static bool Start(Type start)
        {
            object module = Activator.CreateInstance(start);
            return (bool)start.GetMethod("Run", Type.EmptyTypes).Invoke(module, null);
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
                foreach (PropertyInfo property in joint.GetType().GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0))
                    Console.WriteLine("  " + property.Name + " = " + Value(property, joint));
            }
        }

        private static string Value(PropertyInfo property, object owner)
        {
            try { return Convert.ToString(property.GetValue(owner, null)); }
            catch (Exception e) { return "(" + e.GetType().Name + ")"; }
        }
    }
}
