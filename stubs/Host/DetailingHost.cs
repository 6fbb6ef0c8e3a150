// The detailing host's part of the start: the drawing model read into the detailing-host stand-in
// (Autodesk.SOLRADEX.StandIn.DetailingHost, whose name the class here leaves to it), which becomes the
// running program; a module started in that host's command context; what the drawing holds printed after.
//
// Usage: Host detailing <drawing model> <start class> [run context]
//   drawing model: as for "Host sync steel|formwork" (SyncHost.LoadDrawing): "drawing NAME [module=RBCR|RBCS|RBCX]"
//     names the drawing and the detailing module it belongs to (default RBCR, reinforcement), every other line
//     an object of the drawing; "select NAME" picks an object before the command (the user's pick-first);
//     "pick NAME" the user's picks at the command's prompts, in order; "drawing NAME module=RBCS api=net" hands
//     the module the host's .NET application objects (else its COM ones);
//     "units job work=cm cover=cm space=cm length=m surface=m2 mass=kg" the reinforcement job's units
//     (RBCR_ATT_WORK, RBCR_ATT_DEF_COVER ... by name), which a drawing of that module always has;
//     "barnorm NAME steel=B500 diameter=1.2 mass=0.888 ..." a row of the bar norm table (NAME the diameter's
//     name, the other keys BarNormRecord's properties, lengths in the work unit);
//     "registry KIND ATTRIBUTE.PARAMETER=value;value ..." the host's registry defaults for new objects of a
//     kind (RBCS_OBJ_BOLT ...), a list's values by ';'; "choose NAME command=COMMAND" the option (a radio button
//     or check box by its name) that the user checks on that command's screen before OK.
//   start class: the module's Application (an IREXApplication2, e.g. REX.DReinfFootingSpread.Application).
//   run context: the host's command, handed to the module as its RunContext: SOLRADEXCreate (default),
//     SOLRADEXModify, SOLRADEXMcopy, SOLRADEXUpdate, SOLRADEXGenerate, SOLRADEXFormwork, SOLRADEXCreate3d,
//     SOLRADEXCreate3dShape, SOLRADEXCreateShape; several by ',' run in turn, each next one on what the one
//     before made, selected (SOLRADEXCreate,SOLRADEXModify).
// The host starts a module as REX.Common.REXRCADAccess and REXApplication.LoadReferences read it: the product
// type REXInterfaceType.SOLRADEX, the host's COM application objects under "RCad" and "RCadACad" in the
// product's objects, the command as "REX_RunContext" in the extension's references; then the engine is loaded
// and the Application created, asked (the Customization command "UserInterface") whether the command wants
// its window, and shown (its main form modal; AutoOk answers it).
// Tests and other helpers: DetailingStart.Load(model) makes the host, DetailingStart.Context(...) the context,
// DetailingStart.Start(type, context) runs it, DetailingStart.Print() lists the drawing (and, for a reinforcement
// drawing, the elements of its 3D reinforcement model, kept in the drawing's settings "RO3D"/"MANAGER").
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Autodesk.REX.Common;
using Autodesk.SOLRADEX.StandIn;

namespace Host
{
    public static class DetailingStart
    {
        public static int Run(ModelFile model, Type start, string[] args)
        {
            DetailingHost h = Load(model);
            bool result = false;
            REXResultType outcome = REXResultType.Unknown;
            // commands by ',' run one after the other on the drawing; before each next one the user selects
            // what the one before made (the CAD's Previous selection): SOLRADEXCreate,SOLRADEXModify
            string[] commands = (args.Length > 3 ? args[3] : "SOLRADEXCreate").Split(',');
            int[] made = new int[0];
            for (int i = 0; start != null && i < commands.Length; i++)
            {
                if (i > 0)
                {
                    h.Database.PickFirst.Clear();
                    h.Database.PickFirst.AddRange(made);
                }
                int[] before = h.Database.Entities.Select(e => e.Id).ToArray();
                ModelFile.Line drawing = model.Lines.FirstOrDefault(l => l.Kind == "drawing");
                REXContext context = Context(h, commands[i], drawing != null && drawing["api"] == "net");
                // "choose NAME command=COMMAND": the option (radio button, check box) the user checks on that command's screen
                string[] chosen = model.Lines.Where(l => l.Kind == "choose" && l["command"] == commands[i]).Select(l => l.Name).ToArray();
                AutoOk.Answer = form => { foreach (string name in chosen) foreach (System.Windows.Forms.Control c in form.Controls.Find(name, true)) c.GetType().GetProperty("Checked").SetValue(c, true, null); };
                result = Start(start, context);
                AutoOk.Answer = null;
                outcome = context.Extension.Result;
                made = h.Database.Entities.Select(e => e.Id).Except(before).ToArray();
                Console.WriteLine((commands.Length > 1 ? commands[i] + " " : "") + "result: " + result + " (" + outcome + ")");
            }
            Print();
            // a main form that closes with Cancel after its OK has run the module (as 010's and 014's) ends
            // the command well, as the BIM host's starts take it
            return result || outcome == REXResultType.Ok || outcome == REXResultType.Cancel ? 0 : 1;
        }

        /// <summary>The running host with the model's drawing open; "select NAME" lines pick objects first.</summary>
        public static DetailingHost Load(ModelFile model)
        {
            ModelFile.Line drawing = model.Lines.FirstOrDefault(l => l.Kind == "drawing");
            ModelFile objects = new ModelFile();
            objects.Lines.AddRange(model.Lines.Where(l => l.Kind != "select" && l.Kind != "pick" && l.Kind != "units" && l.Kind != "barnorm" && l.Kind != "registry" && l.Kind != "choose"));
            DetailingHost h = SyncHost.LoadDrawing(drawing != null && drawing["module"] != null ? drawing["module"] : "RBCR", objects);
            // a reinforcement drawing keeps the 3D reinforcement model of its elements
            if (h.DrawingModule == "RBCR")
                h.Database.Settings.Attribute("RO3D").Set("MANAGER", new RO3dDataLib.RO3dMngrClass());
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "select"))
                h.Database.PickFirst.Add(h.Database.Entities.First(e => Equals(e.Values["Name"], line.Name)).Id);
            // "pick NAME": the user's picks at the command's prompts, in order
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "pick"))
                h.Database.Input.Enqueue(h.Database.Entities.First(e => Equals(e.Values["Name"], line.Name)).Id);
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "units"))
                foreach (var unit in line.Values)
                {
                    if (unit.Key == "work")
                        h.Database.WorkUnit = unit.Value;
                    string attribute = unit.Key == "work" ? "RBCR_ATT_WORK" : "RBCR_ATT_DEF_" + unit.Key.ToUpperInvariant();
                    h.ComRcad.GetReinforcementJobSettings().Units.GetAttribute(attribute).SetStringValue("RBCR_PAR_NAME", unit.Value);
                }
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "barnorm"))
            {
                BarNormRecord record = new BarNormRecord { DiameterName = line.Name };
                foreach (var value in line.Values)
                {
                    PropertyInfo property = typeof(BarNormRecord).GetProperties().First(p => p.Name.Equals(value.Key, StringComparison.OrdinalIgnoreCase) || p.Name.Equals(value.Key + "Name", StringComparison.OrdinalIgnoreCase));
                    property.SetValue(record, Convert.ChangeType(value.Value, property.PropertyType, CultureInfo.InvariantCulture), null);
                }
                h.Database.BarNorm.Records.Add(record);
            }
            // "registry KIND ATTRIBUTE.PARAMETER=value;value ...": the host's defaults for new objects of a kind
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "registry"))
            {
                DataBag defaults = new DataBag(line.Name);
                foreach (var value in line.Values)
                {
                    string[] path = value.Key.Split('.'), items = value.Value.Split(';');
                    for (int i = 0; i < items.Length; i++)
                    {
                        double number;
                        defaults.Attribute(path[0]).Set(path[1], double.TryParse(items[i], NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? (object)number : items[i], i);
                    }
                }
                h.RegistryDefaults[line.Name] = defaults;
            }
            return h;
        }

        /// <summary>The context the host hands a module for one of its commands.</summary>
        public static REXContext Context(DetailingHost h, string runContext, bool net = false)
        {
            REXContext context = new REXContext();
            context.Control.Mode = REXMode.Editing;
            context.Control.ControlMode = REXControlMode.Object;
            new REX.Common.REXDirectAccess().PresetContext(ref context);
            context.Product.Type = REXInterfaceType.SOLRADEX;
            // the host's application objects: its COM ones, or (net) those of its .NET API
            context.Product.Objects["RCad"] = net ? (object)h.DotRcad : h.ComRcad;
            context.Product.Objects["RCadACad"] = net ? (object)h.DotAutoCAD : h.ComAutoCAD;
            REX.Common.REXController.SetRunContext(ref context, runContext);
            return context;
        }

        /// <summary>The module's Application created in the context and shown, as the host starts it.</summary>
        public static bool Start(Type start, REXContext context)
        {
            IREXApplication2 application = (IREXApplication2)Activator.CreateInstance(start);
            // the module by its name (in the product, its assembly's: the Application's namespace)
            if (string.IsNullOrEmpty(context.Extension.Name))
                context.Extension.Name = start.Namespace;
            AutoOk.Arm(); // nobody at the screen: its modal windows are answered OK
            if (!new REXEnvironment(context.Control.EngineVersion).LoadEngine(ref context))
                return false;
            if (!application.Create(ref context))
                return false;
            // the host asks the module whether its command wants the window (the module may do the command's picks first)
            REXCommand userInterface = new REXCommand(REXCommandType.Customization, "UserInterface");
            application.Command(ref userInterface);
            return application.Show();
        }

        /// <summary>The values of a steel object the run made, by attribute: its parameters' first values.</summary>
        private static string Values(DataBag data)
        {
            return string.Concat(data.AttributeKeys.Where(a => !a.StartsWith("#")).Select(a => "\n      " + a + ": " + string.Join(" ", data.Attribute(a).Keys
                .Where(k => !k.StartsWith("#") && data.Attribute(a).Get(k) != null)
                .Select(k => k + "=" + Show(data.Attribute(a).Get(k))))));
        }

        private static string Show(object value)
        {
            Autodesk.SOLRADEX.Common.RbctDotPoint3d p = value as Autodesk.SOLRADEX.Common.RbctDotPoint3d;
            if (p != null)
                return "(" + Show(p.x) + "," + Show(p.y) + "," + Show(p.z) + ")";
            return value is double ? ((double)value).ToString("0.###", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        /// <summary>The objects of the drawing: id, kind, class, name or text, points; the values of the steel objects a run made.</summary>
        public static void Print()
        {
            DrawingDatabase db = DetailingHost.Current.Database;
            Console.WriteLine("drawing " + db.FullName + ": " + db.Entities.Count + " objects");
            foreach (DrawingEntity e in db.Entities)
                Console.WriteLine("  " + e.Id + " " + e.Kind + (e.ObjectName != e.Kind ? " (" + e.ObjectName + ")" : "")
                    + (e.Values.ContainsKey("Name") ? " '" + e.Values["Name"] + "'" : string.IsNullOrEmpty(e.Text) ? "" : " '" + e.Text + "'")
                    + (e.Data.AttributeKeys.Any() ? " [" + string.Join(",", e.Data.AttributeKeys) + "]" : "")
                    + " " + string.Join(" ", e.Points.Select(p => "(" + string.Join(",", p.Select(v => v.ToString("0.###", CultureInfo.InvariantCulture))) + ")"))
                    + (DetailingHost.Current.DrawingModule == "RBCS" && !e.Values.ContainsKey("Name") ? Values(e.Data) : ""));
            RO3dDataLib.RO3dMngr model = db.Settings.Attribute("RO3D").Get("MANAGER") as RO3dDataLib.RO3dMngr;
            if (model == null)
                return;
            Console.WriteLine("3D reinforcement model: " + model.Elements.Count + " elements, " + model.Bodies.Count + " bodies");
            for (int i = 1; i <= model.Elements.Count; i++)
            {
                RO3dDataLib.IRO3dElement element = model.Elements.Get(i);
                Console.WriteLine("  " + element.ElementType + " '" + element.ElementName + "' x" + element.ElementMultiplier
                    + ": " + element.Solid.MainBodies.Count + "+" + element.Solid.AdjoiningBodies.Count + " bodies, "
                    + element.Reinforcement.Items.Count + " bar items, " + element.Symbols.Cotes.Count + " dimensions, " + element.Symbols.Axises.Count + " axes");
            }
        }
    }
}
