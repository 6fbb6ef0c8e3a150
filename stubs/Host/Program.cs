// The start of the program here: a console that plays one host (see the README for the model files).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Host
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length > 1 && args[0].StartsWith("sync", StringComparison.OrdinalIgnoreCase))
                return SyncHost.Start(args);
            if (args.Length > 1 && args[0].Equals("bridge", StringComparison.OrdinalIgnoreCase))
                return BridgeHost.Start(args);
            if (args.Length < 3)
            {
                Console.WriteLine("usage: Host <revit|robot> <model file> <start class> [more]");
                Console.WriteLine("       Host sync <revit|robot|steel|formwork> <model file> <module class> load|update [other program: BIM|StructAnal|... | <source host> <source model file>]");
                Console.WriteLine("       Host sync-roundtrip <analysis model file> | <source host> <source model file> <target host> [<target model file>]");
                Console.WriteLine("       Host inventor <model file> REX.DInventor2Robot.ExtensionModule|REX.DInventor2Robot.Application import|update|save|load");
                Console.WriteLine("       Host revit-api <model file> <module Application class> <template file>");
                Console.WriteLine("       Host revit-robot <model file> <module Application class> <analysis model file>");
                Console.WriteLine("       Host exchange <model file> REX.DRevit2Robot.RevitToRobotCmd send|sendfile|update|updatefile [file]");
                Console.WriteLine("       Host civil <corridor model file> REX.Bridges.Common.Extension.Civil3D.CivilRoadBuilder");
                Console.WriteLine("       Host bridge <LandXML file> road|bridge|revit|window");
                Console.WriteLine("       Host detailing <drawing model file> <module Application class> [run context: SOLRADEXCreate|SOLRADEXCreate3d|...]");
                Console.WriteLine("       Host steel-export <BIM model file with robot.joint lines> REX.Common.Steel.Connections.REXSteelConnectionManager [joint number]");
                Console.WriteLine("       Host templates <steel drawing model file with connection/parameter lines> SOLRADEX.GardeTro.RbcsAccessor <template name>");
                return 2;
            }
            string host = args[0].ToLowerInvariant();
            ModelFile model = ModelFile.Read(args[1]);
            Type start = FindType(args[2]);
            if (start == null)
                Console.WriteLine("start class not in the build: " + args[2]);
            switch (host)
            {
                case "revit": return BimHost.Run(model, start);
                case "revit-api": return BimHost.RunApi(model, start, args.Length > 3 ? Path.GetFullPath(args[3]) : "");
                case "revit-robot": return BimHost.RunForAnalysis(model, start, ModelFile.Read(args[3]));
                case "exchange": return ExchangeHost.Run(model, start, args);
                case "robot": return AnalysisHost.Run(model, start);
                case "inventor": return MechanicalHost.Run(model, start, args);
                case "civil": return CivilHost.Run(model, start, args);
                case "detailing": return DetailingStart.Run(model, start, args);
                case "steel-export": return SteelExportHost.Run(model, start, args);
                case "templates": return TemplatesHost.Run(model, start, args);
                default:
                    Console.WriteLine("unknown host: " + host);
                    return 2;
            }
        }

        /// <summary>A class of the program by its full name, in the program's assemblies.</summary>
        public static Type FindType(string fullName)
        {
            foreach (string name in new[] { "REX", "REX.DRevit2Robot" })
            {
                Type type = Assembly.Load(name).GetType(fullName);
                if (type != null)
                    return type;
            }
            return null;
        }
    }

    /// <summary>
    /// A model file: one element a line, "kind name key=value ...", '#' starts a comment. A key
    /// without a value is a flag (as "selected").
    /// </summary>
    public class ModelFile
    {
        public class Line
        {
            public string Kind;
            public string Name;
            public Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

            public string this[string key] { get { string value; return Values.TryGetValue(key, out value) ? value : null; } }

            public bool Has(string key) { return Values.ContainsKey(key); }

            public double Number(string key, double fallback = 0)
            {
                string value = this[key];
                return value == null ? fallback : double.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
            }

            public double[] Numbers(string key)
            {
                string value = this[key];
                return value == null ? null : value.Split(',').Select(v => double.Parse(v, System.Globalization.CultureInfo.InvariantCulture)).ToArray();
            }
        }

        public List<Line> Lines = new List<Line>();

        /// <summary>The file read, for the files it names beside it.</summary>
        public string FileName;

        public static ModelFile Read(string path)
        {
            ModelFile model = new ModelFile { FileName = Path.GetFullPath(path) };
            foreach (string raw in File.ReadAllLines(path))
            {
                string text = raw.Split('#')[0].Trim();
                if (text.Length == 0)
                    continue;
                string[] words = text.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                Line line = new Line { Kind = words[0].ToLowerInvariant(), Name = words.Length > 1 ? words[1] : "" };
                foreach (string word in words.Skip(2))
                {
                    int eq = word.IndexOf('=');
                    if (eq < 0)
                        line.Values[word] = "";
                    else
                        line.Values[word.Substring(0, eq)] = word.Substring(eq + 1);
                }
                model.Lines.Add(line);
            }
            return model;
        }
    }
}
