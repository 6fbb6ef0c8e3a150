// 002's steel connection manager as a program uses it (a short example of the library): the BIM model is sent
// to the analysis program by the model exchange (016's RevitToRobotCmd, its first window answered "send"),
// which keeps which bar each member became; in the analysis program the user defines a joint on the bars
// ("robot.joint" lines of the model, as the analysis program's "joint" lines); the manager, with 016's
// content converter and element mapper, exports that joint into the BIM host: it loads the connection's
// module from the engine's Modules folder (laid out by the build), reads the joint through the module's API,
// maps its bars onto the members they were sent from and creates the connection on them with the joint's data.
//
// Usage: Host steel-export <BIM model with robot.joint lines> REX.Common.Steel.Connections.REXSteelConnectionManager <joint number>
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using REX.Common.Steel.Connections;

namespace Host
{
    public static class SteelExportHost
    {
        public static int Run(ModelFile model, Type manager, string[] args)
        {
            ModelFile bim = new ModelFile();
            bim.Lines.AddRange(model.Lines.Where(l => !l.Kind.StartsWith("robot.")));
            UIApplication ui = BimHost.Load(bim);
            Document doc = ui.ActiveUIDocument.Document;
            Dictionary<Element, string> before = doc.AllElements.ToDictionary(e => e, BimHost.Describe);
            EConnectionExportResult result;
            FamilyInstance made = Export(ui, model, manager, int.Parse(args.Length > 3 ? args[3] : "1"), out result) as FamilyInstance;
            Console.WriteLine("export: " + result);
            foreach (Element element in doc.AllElements)
            {
                string now = BimHost.Describe(element), was;
                Console.WriteLine((!before.TryGetValue(element, out was) ? "added:   " : was != now ? "changed: " : "         ") + now);
            }
            if (made != null && made.Location is LocationPoint)
                Console.WriteLine("connection " + made.Id.IntegerValue + " at " + ((LocationPoint)made.Location).Point);
            return result == EConnectionExportResult.Ok && made != null ? 0 : 1;
        }

        /// <summary>
        /// The BIM model sent, the model's "robot.joint" lines defined in the analysis program, and the joint
        /// exported into the BIM host by the manager with 016's converter and mapper; what the export made.
        /// </summary>
        public static object Export(UIApplication ui, ModelFile model, Type manager, int joint, out EConnectionExportResult result)
        {
            // the model sent to the analysis program, running with its section databases
            RobotOM.RobotApplicationClass.StopRunning();
            RobotOM.RobotHost.Start();
            string message = "";
            AutoOk.Arm();
            AutoOk.Answer = form => { foreach (Control send in form.Controls.Find("RadioButtonSend", true)) ((RadioButton)send).Checked = true; };
            Type exchange = Program.FindType("REX.DRevit2Robot.RevitToRobotCmd");
            Console.WriteLine("send: " + BimHost.Execute((IExternalCommand)Activator.CreateInstance(exchange), ui, ref message));
            AutoOk.Answer = null;
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "robot.joint"))
                AnalysisHost.AddJoint(line);

            // the program's context in the BIM host, the engine's current one
            ExternalCommandData data = new ExternalCommandData(ui);
            REXContext context = BimHost.Context(ui, data, message);
            result = EConnectionExportResult.FailedToLaunchModule;
            if (!new REXEnvironment(context.Control.EngineVersion).LoadEngine(ref context))
                return null;
            REX.Common.REXController.m_Context = context;
            // 016's converter and mapper, classes of the exchange's assembly
            System.Reflection.Assembly app = exchange.Assembly;
            object converter = Activator.CreateInstance(app.GetType("SteelContentConversion.SteelContentConverter", true), true);
            object mapper = Activator.CreateInstance(app.GetType("ElementMapping.ElementIdMapper", true), true);
            REXSteelConnectionManager connections = (REXSteelConnectionManager)Activator.CreateInstance(manager, context, converter, mapper);
            connections.SetSourceContext(REX.API.Steel.ESteelConnectionContext.Robot, RobotOM.RobotHost.Application);
            connections.SetDestContext(REX.API.Steel.ESteelConnectionContext.Revit, data);
            return connections.Export(joint, out result);
        }
    }
}
