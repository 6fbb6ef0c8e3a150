// The BIM host's part of the start: the model file read into the BIM-host stand-in's document, the
// selected elements handed to an external command as the host hands them, and what the run added or
// changed printed after it.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Autodesk.REX.Common;

namespace Host
{
    public static class BimHost
    {
        public static int Run(ModelFile model, Type commandType)
        {
            UIApplication ui = Load(model);
            Document doc = ui.ActiveUIDocument.Document;
            Dictionary<Element, string> before = doc.AllElements.ToDictionary(e => e, Describe);

            Result result = Result.Failed;
            if (commandType != null)
            {
                string message = "";
                result = Execute((IExternalCommand)Activator.CreateInstance(commandType), ui, ref message);
                Console.WriteLine("result: " + result + (string.IsNullOrEmpty(message) ? "" : " (" + message + ")"));
            }
            foreach (Element element in doc.AllElements)
            {
                string now = Describe(element), was;
                Console.WriteLine((!before.TryGetValue(element, out was) ? "added:   " : was != now ? "changed: " : "         ") + now);
            }
            return result == Result.Failed ? 1 : 0;
        }

        /// <summary>Runs the command as the host does: in a transaction when the command asks for the automatic mode.</summary>
        public static Result Execute(IExternalCommand command, UIApplication ui, ref string message)
        {
            Document doc = ui.ActiveUIDocument.Document;
            ElementSet selection = ui.ActiveUIDocument.Selection.Elements;
            TransactionAttribute mode = (TransactionAttribute)Attribute.GetCustomAttribute(command.GetType(), typeof(TransactionAttribute));
            Transaction transaction = null;
            if (mode != null && mode.Mode == TransactionMode.Automatic)
            {
                transaction = new Transaction(doc, command.GetType().Name);
                transaction.Start();
            }
            AutoOk.Arm(); // nobody at the screen: its modal windows are answered OK
            Result result = command.Execute(new ExternalCommandData(ui), ref message, selection);
            if (transaction != null)
            {
                // what a command that did not succeed made is taken back
                if (result == Result.Succeeded)
                    transaction.Commit();
                transaction.Dispose();
            }
            return result;
        }

        /// <summary>
        /// A module's run for the analysis program, as the BIM host's link to that program runs it: the
        /// analysis program running with its model file, the BIM host with its own; the module's command
        /// of the BIM host (DirectRevitAccess beside the application) reinforces the selection first, then
        /// the module's application is created on the selection in the "Robot" run context, the caller
        /// asking for the bars (IsFreezed), and shown; the analysis program's RC footings and their bars
        /// printed after (metres).
        /// </summary>
        public static int RunForAnalysis(ModelFile model, Type start, ModelFile analysisModel)
        {
            AnalysisHost.Load(analysisModel);
            UIApplication ui = Load(model);
            Type command = start == null ? null : start.Assembly.GetType(start.Namespace + ".DirectRevitAccess");
            if (command == null)
                return 1;
            string message = "";
            Console.WriteLine("BIM host run: " + Execute((IExternalCommand)Activator.CreateInstance(command), ui, ref message));

            REX.Common.REXApplication application = (REX.Common.REXApplication)Activator.CreateInstance(start);
            REXContext context = Context(ui, new ExternalCommandData(ui), message);
            REX.Common.REXController.SetRunContext(ref context, "Robot");
            REX.Common.Robot.RobotReinfSettings caller = new REX.Common.Robot.RobotReinfSettings();
            caller.IsFreezed = true;
            caller.Write(ref context);
            bool created = new REXEnvironment(context.Control.EngineVersion).LoadEngine(ref context) && application.Create(ref context);
            AutoOk.Arm(); // nobody at the screen: its modal windows are answered OK
            if (created)
                application.Show();
            Console.WriteLine("analysis program run: " + (created ? context.Extension.Result.ToString() : "not created"));

            RobotOM.IRobotProjectComponentMngr components = RobotOM.RobotHost.Application.Project.ComponentMngr;
            for (int level = 1; level <= components.LevelCount; level++)
            {
                RobotOM.IRobotCollection footings = components.Get(RobotOM.IRobotProjectComponentType.I_PCT_RCFOOT, components.GetLevelName(level));
                for (int i = 1; i <= footings.Count; i++)
                {
                    bsf.RCFoot foot = (bsf.RCFoot)((RobotOM.IRobotProjectComponent)footings.Get(i)).Data;
                    butl.RCReinforcingBars bars = ((butl.RCReinforcement)foot.Reinforcement).Bars;
                    Console.WriteLine(string.Format(System.Globalization.CultureInfo.InvariantCulture, "rc footing {0}: {1} x {2} x {3}, cover {4}, {5} bars", ((RobotOM.RCMemberBase)foot).Name,
                        foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_WIDTH), foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_DEPTH), foot.Geometry.get_Dim(bsf.IRCFootDimensionType.I_FDT_HEIGHT), foot.CalculationOptions.Cover, bars.Count));
                    for (int b = 1; b <= bars.Count; b++)
                        Console.WriteLine(string.Format(System.Globalization.CultureInfo.InvariantCulture, "  {0} {1} d={2} at ({3:0.###},{4:0.###},{5:0.###}) along ({6:0.###},{7:0.###},{8:0.###}) length {9:0.###}, {10} segments",
                            bars[b].Type, bars[b].SubType, bars[b].Diameter, bars[b].Position.X, bars[b].Position.Y, bars[b].Position.Z,
                            bars[b].DirectionX.X, bars[b].DirectionX.Y, bars[b].DirectionX.Z, bars[b].Shape.Length, bars[b].Shape.Segments.Count));
                }
            }
            return created ? 0 : 1;
        }

        /// <summary>
        /// A module's automation called as a program that scripts the BIM host calls it: Execute of the
        /// module's API on the selected elements with the template file; the error list and the elements
        /// printed after it.
        /// </summary>
        public static int RunApi(ModelFile model, Type start, string template)
        {
            UIApplication ui = Load(model);
            Document doc = ui.ActiveUIDocument.Document;
            Dictionary<Element, string> before = doc.AllElements.ToDictionary(e => e, Describe);
            List<string> errors = start == null ? null : ExecuteApi((REX.Common.REXApplication)Activator.CreateInstance(start), ui, template);
            Console.WriteLine(errors == null ? "no automation" : "errors: " + errors.Count);
            foreach (string error in errors ?? new List<string>())
                Console.WriteLine("  " + error);
            foreach (Element element in doc.AllElements)
            {
                string now = Describe(element), was;
                Console.WriteLine((!before.TryGetValue(element, out was) ? "added:   " : was != now ? "changed: " : "         ") + now);
            }
            return errors == null || errors.Count > 0 ? 1 : 0;
        }

        /// <summary>
        /// Execute of the module's API on the host's selection with the template file, in a transaction;
        /// the error list, or null when the module gives no API. A template not there yet is first saved
        /// from the module (its data on the selection), as the user saves one from the module.
        /// </summary>
        public static List<string> ExecuteApi(REX.Common.REXApplication application, UIApplication ui, string template)
        {
            using (Transaction transaction = new Transaction(ui.ActiveUIDocument.Document, "automation"))
            {
                transaction.Start();
                if (template != "" && !System.IO.File.Exists(template))
                    Console.WriteLine("template " + template + (SaveTemplate((REX.Common.REXApplication)Activator.CreateInstance(application.GetType()), ui, template) ? " saved" : " not saved"));
                REX.API.IExtensionAPI api = CreateApi(application, ui);
                if (api == null)
                    return null;
                List<string> errors = api.Automation.Execute(ui.ActiveUIDocument.Selection.Elements.Cast<object>().ToList(), template, false);
                transaction.Commit();
                return errors;
            }
        }

        /// <summary>
        /// The template saved as the user saves one from the module in the host: the module run on the
        /// selection in the template-editing context with the template's path, its window answered OK.
        /// </summary>
        public static bool SaveTemplate(REX.Common.REXApplication application, UIApplication ui, string template)
        {
            REXContext context = Context(ui, new ExternalCommandData(ui), "");
            REX.Common.REXController.SetRunContext(ref context, "OperationEditTemplate");
            REX.Common.REXController.SetTemplatePath(ref context, template);
            AutoOk.Arm(); // nobody at the screen: its modal windows are answered OK
            if (!new REXEnvironment(context.Control.EngineVersion).LoadEngine(ref context) || !application.Create(ref context))
                return false;
            application.Show();
            return System.IO.File.Exists(template);
        }

        /// <summary>
        /// The context the BIM host hands a module on the selection: its command data, the selected
        /// elements and the message, as a command's start presets it.
        /// </summary>
        public static REXContext Context(UIApplication ui, ExternalCommandData data, string message)
        {
            REXContext context = new REXContext();
            context.Control.Mode = REXMode.Editing;
            context.Control.ControlMode = REXControlMode.Revit;
            ElementSet elements = ui.ActiveUIDocument.Selection.Elements;
            new REX.Common.REXDirectRevitAccess().PresetContext(ref data, ref message, ref elements, ref context);
            return context;
        }

        /// <summary>
        /// The module created on the host's selection without its window, in the host's API context, and
        /// the API object it hands out.
        /// </summary>
        public static REX.API.IExtensionAPI CreateApi(REX.Common.REXApplication application, UIApplication ui)
        {
            REXContext context = Context(ui, new ExternalCommandData(ui), "");
            REX.Common.REXController.SetAPIRunContext(ref context);
            context.Extension.References["REX_NoUI"] = true;
            if (!new REXEnvironment(context.Control.EngineVersion).LoadEngine(ref context) || !application.Create(ref context))
                return null;
            REXCommand command = new REXCommand(REXCommandType.GetInformation, "APIInterface");
            return application.GetExtension().Command(ref command) as REX.API.IExtensionAPI;
        }

        /// <summary>The host with the model file's elements in its active document and its selection.</summary>
        public static UIApplication Load(ModelFile model)
        {
            Application app = new Application();
            Document doc = new Document(app, "model", false);
            UIApplication ui = new UIApplication(app) { ActiveUIDocument = new UIDocument(doc) };
            Dictionary<string, Element> named = new Dictionary<string, Element>();
            foreach (ModelFile.Line line in model.Lines)
            {
                Element element = Create(doc, line, named);
                if (element == null)
                    throw new FormatException("unknown kind of element: " + line.Kind);
                // a family instance with a Mark keeps the name of its type, as the host names it; the line's name stays its name in the file
                if (!(element is FamilyInstance) || element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK) == null)
                    element.Name = line.Name;
                named[line.Name] = element;
                if (line.Has("selected"))
                    ui.ActiveUIDocument.Selection.Elements.Insert(element);
            }
            return ui;
        }

        private static readonly string[] Known = { "selected", "family", "type", "at", "from", "to", "level", "base", "top", "material", "points", "class", "elevation", "host", "category" };

        private static Element Create(Document doc, ModelFile.Line line, Dictionary<string, Element> named)
        {
            Element element;
            switch (line.Kind)
            {
                case "level":
                    element = doc.AddElement(new Level { Elevation = line.Number("elevation") });
                    return element;
                case "material":
                    element = line["class"] == "steel" ? doc.AddElement<Material>(new MaterialSteel()) : doc.AddElement<Material>(new MaterialConcrete());
                    break;
                case "column":
                case "beam":
                case "brace":
                case "footing":
                    element = doc.AddElement(NewInstance(doc, line, named));
                    break;
                case "wall":
                    Wall wall = doc.AddElement(new Wall { WallType = TypeOf<WallType>(doc, line, named) });
                    wall.Location = new LocationCurve(LineOf(line));
                    wall.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_Walls);
                    element = wall;
                    break;
                case "floor":
                    Floor floor = doc.AddElement(new Floor { FloorType = TypeOf<FloorType>(doc, line, named) });
                    floor.Profile = Outline(line);
                    floor.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_Floors);
                    element = floor;
                    break;
                case "grid":
                    element = doc.AddElement(new Grid { Curve = LineOf(line), GridType = TypeOf<GridType>(doc, line, named) });
                    return element;
                case "familytype": // a loaded family's type with no instance; category = the category's number
                    element = TypeOf<FamilySymbol>(doc, line, named);
                    element.Category = doc.Settings.Categories.get_Item((BuiltInCategory)(int)line.Number("category"));
                    break;
                case "rebarbartype": // diameter in feet
                    element = doc.AddElement(new RebarBarType { BarDiameter = line.Number("diameter") });
                    break;
                case "rebarhooktype": // angle in radians, style Standard or StirrupTie
                    element = doc.AddElement(new RebarHookType { HookAngle = line.Number("angle"), Style = line["style"] == "StirrupTie" ? RebarStyle.StirrupTie : RebarStyle.Standard });
                    break;
                case "rebarcovertype": // distance in feet
                    element = doc.AddElement(new RebarCoverType { CoverDistance = line.Number("distance") });
                    break;
                default:
                    return null;
            }
            if (line.Has("level"))
                element.Level = (Level)named[line["level"]];
            if (line.Has("level") && (line.Kind == "beam" || line.Kind == "brace") && !line.Has("INSTANCE_REFERENCE_LEVEL_PARAM")) // its reference level, as the host gives every beam and brace
                element.AddParameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, named[line["level"]].Id);
            // the host's material parameter is of the material type; a column's and a beam's or brace's under the name the host gives it
            if (line.Has("material") && (line.Kind == "column" || line.Kind == "beam" || line.Kind == "brace"))
                element.AddParameter(new InternalDefinition(line.Kind == "column" ? "Column Material" : "Beam Material", BuiltInParameter.MATERIAL_ID_PARAM) { ParameterType = ParameterType.Material }, StorageType.ElementId).Set(named[line["material"]].Id);
            else if (line.Has("material"))
                element.AddParameter(BuiltInParameter.MATERIAL_ID_PARAM, named[line["material"]].Id).Definition.ParameterType = ParameterType.Material;
            foreach (KeyValuePair<string, string> pair in line.Values.Where(p => !Known.Contains(p.Key)))
                AddParameter(element, pair.Key, pair.Value, named);
            return element;
        }

        private static FamilyInstance NewInstance(Document doc, ModelFile.Line line, Dictionary<string, Element> named)
        {
            FamilyInstance instance = new FamilyInstance { Symbol = TypeOf<FamilySymbol>(doc, line, named) };
            switch (line.Kind)
            {
                case "column":
                    instance.StructuralType = StructuralType.Column;
                    instance.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_StructuralColumns);
                    double[] at = line.Numbers("at");
                    instance.Location = new LocationPoint(new XYZ(at[0], at[1], at.Length > 2 ? at[2] : ((Level)named[line["base"]]).Elevation + line.Number("FAMILY_BASE_LEVEL_OFFSET_PARAM"))); // at its base, as the host places it
                    instance.AddParameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, named[line["base"]].Id);
                    instance.AddParameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, named[line["top"]].Id);
                    instance.AddParameter(BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE, 0); // the column's end releases, as the host gives every column (fixed unless the line sets them)
                    instance.AddParameter(BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE, 0);
                    instance.AddParameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, 0.0); // and its level offsets (0 unless the line sets them)
                    instance.AddParameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, 0.0);
                    instance.Level = (Level)named[line["base"]];
                    break;
                case "footing":
                    instance.StructuralType = StructuralType.Footing;
                    instance.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_StructuralFoundation);
                    double[] p = line.Numbers("at");
                    instance.Location = new LocationPoint(new XYZ(p[0], p[1], p[2]));
                    break;
                default:
                    instance.StructuralType = line.Kind == "beam" ? StructuralType.Beam : StructuralType.Brace;
                    instance.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_StructuralFraming);
                    instance.Location = new LocationCurve(LineOf(line));
                    if (line.Kind == "beam" && line.Has("level")) // the heights of its ends above its level, as the host gives every beam
                        foreach (int end in new[] { 0, 1 })
                            instance.AddParameter(new InternalDefinition(end == 0 ? "Start Level Offset" : "End Level Offset", end == 0 ? BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION : BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION), StorageType.Double)
                                .Set(((LocationCurve)instance.Location).Curve.get_EndPoint(end).Z - ((Level)named[line["level"]]).Elevation);
                    break;
            }
            if (instance.Symbol.Category == null)
                instance.Symbol.Category = instance.Category; // a family's type is of its family's category, as the host holds it
            return instance;
        }

        /// <summary>The element type named by the line's family and type, made on first use; "type.KEY=value" sets its parameters, "family.KEY=value" its family's.</summary>
        private static T TypeOf<T>(Document doc, ModelFile.Line line, Dictionary<string, Element> named) where T : ElementType, new()
        {
            string key = "type:" + line["family"] + ":" + line["type"];
            Element found;
            if (named.TryGetValue(key, out found))
                return (T)found;
            T type = doc.AddElement(new T { Name = line["type"] });
            FamilySymbol symbol = type as FamilySymbol;
            if (symbol != null)
            {
                symbol.Family = doc.AddElement(new Family { Name = line["family"] });
                foreach (KeyValuePair<string, string> pair in line.Values.Where(p => p.Key.StartsWith("family.")))
                    AddParameter(symbol.Family, pair.Key.Substring(7), pair.Value, named);
            }
            foreach (KeyValuePair<string, string> pair in line.Values.Where(p => p.Key.StartsWith("type.")))
                AddParameter(type, pair.Key.Substring(5), pair.Value, named);
            WallType wallType = type as WallType;
            if (wallType != null)
                wallType.Width = line.Number("type.width");
            named[key] = type;
            return type;
        }

        private static void AddParameter(Element element, string key, string text, Dictionary<string, Element> named)
        {
            if (key.StartsWith("type.") || key.StartsWith("family."))
                return;
            int whole; // a whole number is an integer parameter (AsInteger), which AsDouble reads as well
            double number;
            object value = int.TryParse(text, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, out whole) ? (object)whole
                : double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out number) ? (object)number
                : named.ContainsKey(text) ? (object)named[text].Id : text;
            BuiltInParameter builtIn;
            if (Enum.TryParse(key, out builtIn))
                element.AddParameter(builtIn, value);
            else
                element.AddParameter(key.Replace('_', ' '), value); // a parameter named with spaces is written with underscores ("Shape_Type")
        }

        private static Line LineOf(ModelFile.Line line)
        {
            double[] a = line.Numbers("from"), b = line.Numbers("to");
            return new Line(new XYZ(a[0], a[1], a.Length > 2 ? a[2] : 0), new XYZ(b[0], b[1], b.Length > 2 ? b[2] : 0), true);
        }

        private static CurveArray Outline(ModelFile.Line line)
        {
            double[] xy = line.Numbers("points");
            CurveArray outline = new CurveArray();
            for (int i = 0; i < xy.Length; i += 2)
            {
                int j = (i + 2) % xy.Length;
                outline.Append(new Line(new XYZ(xy[i], xy[i + 1], 0), new XYZ(xy[j], xy[j + 1], 0), true));
            }
            return outline;
        }

        /// <summary>An element as printed: its kind, id, name, type, host and parameters.</summary>
        public static string Describe(Element element)
        {
            string text = element.GetType().Name + " " + element.Id + " '" + element.Name + "'";
            if (element.ObjectType != null)
                text += " type '" + element.ObjectType.Name + "'";
            Element host = element is FamilyInstance ? ((FamilyInstance)element).Host : element is Rebar ? ((Rebar)element).Host : null;
            if (host != null)
                text += " on " + host.Id;
            if (element is Rebar) // its hooks at start and end
                text += " hooks " + (((Rebar)element).StartHook == null ? "-" : ((Rebar)element).StartHook.Name) + "/" + (((Rebar)element).EndHook == null ? "-" : ((Rebar)element).EndHook.Name);
            if (element is Rebar) // its path, in feet
                foreach (Curve curve in ((Rebar)element).Curves)
                    text += string.Format(System.Globalization.CultureInfo.InvariantCulture, " ({0:0.###},{1:0.###},{2:0.###})-({3:0.###},{4:0.###},{5:0.###})",
                        curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, curve.GetEndPoint(0).Z, curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, curve.GetEndPoint(1).Z);
            foreach (Parameter parameter in element.Parameters)
                text += " " + parameter.Definition.Name + "=" + (parameter.AsValueString() ?? parameter.AsString());
            return text;
        }
    }
}
