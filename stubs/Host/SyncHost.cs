// The synchronization part of the start: a host's model file read into that host's stand-in, one
// synchronization module (REX.ModelSynch.ISynchronizationModule) handed the host as that host hands
// it, and the module asked to read the host model into a reference model (load) or to write the
// reference model into the host (update: the model that another host's module loads from its own
// model, marked against what this host holds); the reference model or the host model printed after.
// The round trip reads the analysis program's model with its module and writes it into an empty
// BIM-host document with the BIM host's module (or one host's model into another's).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Autodesk.REX.Common;
using Autodesk.Revit.UI;
using Autodesk.SOLRADEX.StandIn;
using REX.ModelSynch;
using REX.ModelSynch.Model;

namespace Host
{
    public static class SyncHost
    {
        /// <summary>Host sync &lt;host&gt; &lt;model&gt; &lt;module class&gt; load|update, or Host sync-roundtrip &lt;analysis model&gt;.</summary>
        public static int Start(string[] args)
        {
            AutoOk.Arm(); // nobody at the screen: a module's messages are answered OK
            if (args[0].ToLowerInvariant() == "sync-roundtrip")
                return RoundTrip(args);
            if (args.Length < 5)
            {
                Console.WriteLine("usage: Host sync <revit|robot|steel|formwork> <model file> <module class> load|update [BIM|StructAnal|SteelDetailing|FormworkDetailing | <source host> <source model file>]");
                return 2;
            }
            Type moduleType = Program.FindType(args[3]);
            if (moduleType == null)
                Console.WriteLine("module class not in the build: " + args[3]);
            // update SOURCEHOST SOURCEMODEL: the reference model that the source host's module loads is written
            if (args.Length > 6 && Modules.ContainsKey(args[5].ToLowerInvariant()))
                return Update(args[5].ToLowerInvariant(), ModelFile.Read(args[6]), args[1].ToLowerInvariant(), ModelFile.Read(args[2]), moduleType);
            EnumSynchAppType other = args.Length > 5 ? (EnumSynchAppType)Enum.Parse(typeof(EnumSynchAppType), args[5], true) : EnumSynchAppType.BIM;
            return Run(args[1].ToLowerInvariant(), ModelFile.Read(args[2]), moduleType, args[4].ToLowerInvariant(), other);
        }

        /// <summary>The target's model as its module read it back after the last Update.</summary>
        public static ReferenceModel ReadBack { get; private set; }

        /// <summary>Each host's synchronization module and the kind of program it is to the others.</summary>
        private static readonly Dictionary<string, KeyValuePair<string, EnumSynchAppType>> Modules = new Dictionary<string, KeyValuePair<string, EnumSynchAppType>>
        {
            { "revit", new KeyValuePair<string, EnumSynchAppType>("REX.ModelSynch.Rvt.SynchronizationModule", EnumSynchAppType.BIM) },
            { "robot", new KeyValuePair<string, EnumSynchAppType>("REX.ModelSynch.Rsa.SynchronizationModule", EnumSynchAppType.StructAnal) },
            { "steel", new KeyValuePair<string, EnumSynchAppType>("REX.ModelSynch.SolradexSteel.SynchronizationModule", EnumSynchAppType.SteelDetailing) },
            { "formwork", new KeyValuePair<string, EnumSynchAppType>("REX.ModelSynch.SolradexFrm.SynchronizationModule", EnumSynchAppType.FormworkDetailing) },
        };

        /// <summary>
        /// Host sync TARGETHOST TARGETMODEL MODULE update SOURCEHOST SOURCEMODEL: the source host's
        /// module loads its reference model; the target's module loads what the target holds, and the
        /// source's levels and members are written into it (see Mark): what the target lacks is
        /// created, what has another section or material is updated, what the source lacks is erased.
        /// The written model's report and the target's model read back by its module are printed; where the
        /// source's load fails, the target is left as it is.
        /// </summary>
        public static int Update(string sourceHost, ModelFile sourceModel, string host, ModelFile model, Type moduleType)
        {
            if (moduleType == null)
                return 2;
            AutoOk.Arm(); // nobody at the screen: a module's messages are answered OK
            Progress progress = new Progress();
            ISynchronizationModule source = Attach(sourceHost, sourceModel, (ISynchronizationModule)Activator.CreateInstance(Program.FindType(Modules[sourceHost].Key)));
            ReferenceModel refModel = new ReferenceModel();
            bool loaded = source.LoadRefModel(ref refModel, progress, Modules[host].Value);
            progress.Done();
            source.Close();
            Console.WriteLine("load from " + sourceHost + ": " + loaded);
            Console.Write(Describe(refModel));
            if (!loaded)
                return 1; // the source's module reports its load failed: nothing is written into the target

            ISynchronizationModule module = Attach(host, model, (ISynchronizationModule)Activator.CreateInstance(moduleType));
            ReferenceModel held = new ReferenceModel();
            bool heldLoaded = module.LoadRefModel(ref held, progress, Modules[sourceHost].Value);
            progress.Done();
            Console.WriteLine("load from " + host + ": " + heldLoaded);
            ReferenceModel written = Mark(refModel, held);
            bool updated = module.UpdateRefModel(ref written, progress);
            progress.Done();
            Console.WriteLine("update of " + host + ": " + updated);
            foreach (RefElementBase element in Elements(written))
                Console.WriteLine("  " + element.GetType().Name + " " + (element.UnId != null ? element.UnId.AsString() : "-") + " " + Report(element));
            PrintHost(host);
            ReadBack = new ReferenceModel();
            ReferenceModel readBack = ReadBack;
            bool read = module.LoadRefModel(ref readBack, progress, Modules[sourceHost].Value);
            progress.Done();
            Console.WriteLine("read back: " + read);
            Console.Write(Describe(readBack));
            module.Close();
            return loaded && heldLoaded && updated && read ? 0 : 1;
        }

        /// <summary>One job of a module on one host; other is the kind of program on the other side.</summary>
        public static int Run(string host, ModelFile model, Type moduleType, string job, EnumSynchAppType other)
        {
            if (moduleType == null)
                return 2;
            ISynchronizationModule module = Attach(host, model, (ISynchronizationModule)Activator.CreateInstance(moduleType));
            ReferenceModel refModel = new ReferenceModel();
            Progress progress = new Progress();
            bool result;
            if (job == "update")
            {
                // what the host holds now is read first and written back as it is
                result = module.LoadRefModel(ref refModel, progress, other);
                progress.Done();
                Console.WriteLine("load: " + result);
                result = module.UpdateRefModel(ref refModel, progress);
                progress.Done();
                Console.WriteLine("update: " + result);
                PrintHost(host);
            }
            else
            {
                result = module.LoadRefModel(ref refModel, progress, other);
                progress.Done();
                Console.WriteLine("load: " + result);
                Console.Write(Describe(refModel));
            }
            module.Close();
            return result ? 0 : 1;
        }

        /// <summary>Host sync-roundtrip &lt;analysis model&gt;: the analysis program's model read by its module and written by the BIM host's module into an empty document; or Host sync-roundtrip SOURCEHOST SOURCEMODEL TARGETHOST [TARGETMODEL]: the source's model written into the target's (empty where no model is named).</summary>
        public static int RoundTrip(string[] args)
        {
            if (args.Length < 4)
                return Update("robot", ModelFile.Read(args[1]), "revit", new ModelFile(), Program.FindType(Modules["revit"].Key));
            string target = args[3].ToLowerInvariant();
            return Update(args[1].ToLowerInvariant(), ModelFile.Read(args[2]), target, args.Length > 4 ? ModelFile.Read(args[4]) : new ModelFile(), Program.FindType(Modules[target].Key));
        }

        /// <summary>The host's stand-in with the model in it, handed to the module as that host hands it.</summary>
        public static ISynchronizationModule Attach(string host, ModelFile model, ISynchronizationModule module)
        {
            switch (host)
            {
                case "revit":
                    bimApp = BimHost.Load(model);
                    Face(bimApp.ActiveUIDocument.Document);
                    REXContext context = new REXContext();
                    context.Control.UserInterface = false;
                    module.SetSynchronizationMode(EnumSynchronizationMode.Transfer);
                    module.SetApplicationObject(bimApp.Application, new ExternalCommandData(bimApp), context);
                    break;
                case "robot":
                    AnalysisHost.Load(model);
                    // a section line names a section of the program's database: its data carries that name
                    foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind == "section"))
                        ((RobotOM.IRobotBarSectionData)RobotOM.RobotHost.Structure.Labels.Get(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, line.Name).Data).Name = line.Name;
                    module.SetApplicationObject(RobotOM.RobotHost.Application, null, null);
                    break;
                case "steel":
                case "formwork":
                    DetailingHost h = LoadDrawing(host == "steel" ? "RBCS" : "RBCX", model);
                    if (host == "steel")
                        module.SetApplicationObject(new CadObjProxy(h.ComAutoCAD, h.ComRcad), null, null);
                    else
                        module.SetApplicationObject(new CadObjProxy(h.DotAutoCAD, h.DotRcad), null, null);
                    // the drawing the model names is the one opened in the host
                    AnswerArexCommands(h);
                    if (!module.ActivateUserDocument(h.Database.FullName))
                        Console.WriteLine("document not activated: " + h.Database.FullName);
                    break;
                default:
                    throw new ArgumentException("unknown host: " + host);
            }
            return module;
        }

        private static UIApplication bimApp;

        /// <summary>The document of the BIM host last attached.</summary>
        public static Autodesk.Revit.DB.Document BimDocument { get { return bimApp.ActiveUIDocument.Document; } }

        /// <summary>
        /// Every placed member of the BIM host faces a way: a column the plan's y axis turned by its
        /// rotation, a beam or brace square to its line in plan. The model file gives none, so each
        /// member of the document is given the way the host gives a member placed without one; and the
        /// material parameter of an element is of the kind the host gives it (a material).
        /// </summary>
        private static void Face(Autodesk.Revit.DB.Document doc)
        {
            // the host's material parameter holds a material
            foreach (Autodesk.Revit.DB.Element element in doc.AllElements)
            {
                Autodesk.Revit.DB.Parameter material = element.get_Parameter(Autodesk.Revit.DB.BuiltInParameter.MATERIAL_ID_PARAM);
                if (material != null)
                    material.Definition.ParameterType = Autodesk.Revit.DB.ParameterType.Material;
            }
            foreach (Autodesk.Revit.DB.FamilyInstance instance in doc.AllElements.OfType<Autodesk.Revit.DB.FamilyInstance>().Where(i => i.FacingOrientation == null))
            {
                Autodesk.Revit.DB.LocationPoint point = instance.Location as Autodesk.Revit.DB.LocationPoint;
                Autodesk.Revit.DB.LocationCurve curve = instance.Location as Autodesk.Revit.DB.LocationCurve;
                if (point != null)
                    instance.FacingOrientation = new Autodesk.Revit.DB.XYZ(-Math.Sin(point.Rotation), Math.Cos(point.Rotation), 0);
                else if (curve != null)
                {
                    Autodesk.Revit.DB.XYZ d = curve.Curve.get_EndPoint(1) - curve.Curve.get_EndPoint(0);
                    double plan = Math.Sqrt(d.X * d.X + d.Y * d.Y);
                    instance.FacingOrientation = plan > 1e-9 ? new Autodesk.Revit.DB.XYZ(-d.Y / plan, d.X / plan, 0) : new Autodesk.Revit.DB.XYZ(0, 1, 0);
                }
            }
        }
        private static System.Windows.Forms.Timer arexTimer;

        /// <summary>
        /// The detailing host's part in a module's document command: a command the module asks for
        /// with RunArexCmd (the stand-in notes it in the drawing's log as "AREX") is run by the host
        /// when its message loop next turns, and the clients registered with the command server are
        /// told it is done.
        /// </summary>
        private static void AnswerArexCommands(DetailingHost h)
        {
            if (arexTimer != null)
                arexTimer.Dispose();
            int answered = h.Database.Log.Count(l => l == "AREX");
            arexTimer = new System.Windows.Forms.Timer { Interval = 100 };
            arexTimer.Tick += (sender, e) =>
            {
                int asked = h.Database.Log.Count(l => l == "AREX");
                for (; answered < asked; answered++)
                    REXAsyncCommandClientServer.ServerSOLRADEXObject().Post("AREX", null);
            };
            arexTimer.Start();
        }

        /// <summary>
        /// A drawing of the detailing host: "drawing NAME" names its file, "section NAME db=DATABASE
        /// [h=HEIGHT b=WIDTH]" and "material NAME db=DATABASE" are entries of its catalogues (of a formwork drawing,
        /// "material NAME type=MATERIALTYPE weight=UNITWEIGHT" is a material of the drawing, in N/m3);
        /// every other line is an
        /// object of the drawing: "KIND NAME object=CLASS attr.key=value ... key=value", the kind an
        /// eRBC*_OBJ member name or a kind of the drawing's tables (STOREY, PLANE ...), in capitals;
        /// "attr.key" a value of the object's attribute attr (both named as the host's attribute and
        /// parameter enumerations name them, or as the code names them), ';' parting the values of
        /// one parameter; "points" its points (x,y,z,...); any other key a plain value. A value that
        /// names an object above stands for its id; x,y or x,y,z is a point (the COM server's
        /// points are arrays); 16 numbers a matrix, row by row (.NET API only). "drawing NAME api=net"
        /// reads a steel drawing's values as its .NET API holds them (else as its COM server).
        /// </summary>
        public static DetailingHost LoadDrawing(string drawingModule, ModelFile model)
        {
            ModelFile.Line drawing = model.Lines.FirstOrDefault(l => l.Kind == "drawing");
            DetailingHost h = DetailingHost.Start(drawingModule, drawing != null ? drawing.Name : "Drawing1.dwg");
            // a steel drawing is read through the COM server, unless the model says its .NET API (api=net)
            bool com = drawingModule == "RBCS" && (drawing == null || drawing["api"] != "net");
            Dictionary<string, int> named = new Dictionary<string, int>();
            foreach (ModelFile.Line line in model.Lines.Where(l => l.Kind != "drawing"))
            {
                // a material of the formwork drawing: "material NAME type=MATERIALTYPE weight=UNITWEIGHT"
                // (N/m3), kept by the drawing's material service as the host keeps it
                if (line.Kind == "material" && drawingModule == "RBCX")
                {
                    Autodesk.SOLRADEX.Formwork.Objects.Material material = new Autodesk.SOLRADEX.Formwork.Objects.Material();
                    material.Name = line.Name;
                    material.Type = (Autodesk.SOLRADEX.Formwork.Enums.MaterialType)Enum.Parse(typeof(Autodesk.SOLRADEX.Formwork.Enums.MaterialType), line["type"] ?? "REINFORCED_CONCRETE", true);
                    material.UnitWeight = new Autodesk.SOLRADEX.Common.Units.N_per_m3(line.Number("weight"));
                    named[line.Name] = h.DotRcad.GetFormworkService().GetMaterialService().AddMaterial(material);
                    h.Database.Get(named[line.Name]).Values["Name"] = line.Name;
                    continue;
                }
                // the sections and materials of the drawing's catalogues: "section NAME db=DATABASE"
                if (line.Kind == "section" || line.Kind == "material")
                {
                    (line.Kind == "section" ? h.Database.Sections : h.Database.Materials).Add(line.Has("h") ? new[] { line["db"] ?? "", line.Name, line["type"] ?? "", line["h"], line["b"] } : new[] { line["db"] ?? "", line.Name, line["type"] ?? "" });
                    continue;
                }
                DrawingEntity e = h.Database.Add(line.Kind.ToUpperInvariant(), line["object"]);
                named[line.Name] = e.Id;
                e.Text = line["text"] ?? line.Name;
                e.Values["Name"] = line.Name;
                foreach (KeyValuePair<string, string> pair in line.Values)
                {
                    int dot = pair.Key.IndexOf('.');
                    if (pair.Key == "object" || pair.Key == "text")
                        continue;
                    if (pair.Key == "points")
                    {
                        double[] xyz = line.Numbers("points");
                        for (int i = 0; i + 2 < xyz.Length; i += 3)
                            e.Points.Add(new[] { xyz[i], xyz[i + 1], xyz[i + 2] });
                    }
                    else if (dot > 0)
                    {
                        object attribute = Member(drawingModule, "_ATT", pair.Key.Substring(0, dot)), parameter = Member(drawingModule, "_PAR", pair.Key.Substring(dot + 1));
                        string[] values = pair.Value.Split(';');
                        for (int i = 0; i < values.Length; i++)
                            e.Data.Attribute(attribute).Set(parameter, named.ContainsKey(values[i]) ? named[values[i]] : Value(values[i], com), i);
                    }
                    else
                        e.Values[pair.Key] = named.ContainsKey(pair.Value) ? named[pair.Value] : Value(pair.Value, com);
                }
            }
            return h;
        }

        /// <summary>The member of the host's enumeration (…_ATT or …_PAR, the drawing module's first) of that name, else the name.</summary>
        private static object Member(string drawingModule, string suffix, string name)
        {
            IEnumerable<Type> enums = typeof(DetailingHost).Assembly.GetTypes().Where(t => t.IsEnum && t.Name.EndsWith(suffix) && Enum.IsDefined(t, name));
            Type found = enums.OrderBy(t => t.Name.IndexOf(drawingModule, StringComparison.OrdinalIgnoreCase) >= 0 ? 0 : 1).FirstOrDefault();
            return found != null ? Enum.Parse(found, name) : name;
        }

        private static object Value(string text, bool com)
        {
            double number;
            string[] xyz = text.Split(',');
            if (xyz.Length >= 2 && xyz.Length <= 3 && xyz.All(v => double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out number)))
            {
                double[] p = xyz.Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
                if (com)
                    return p;
                return p.Length == 2 ? (object)new Autodesk.SOLRADEX.Common.RbctDotPoint2d(p[0], p[1]) : new Autodesk.SOLRADEX.Common.RbctDotPoint3d(p[0], p[1], p[2]);
            }
            // 16 numbers: a matrix of the .NET API, row by row
            if (xyz.Length == 16 && !com && xyz.All(v => double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out number)))
            {
                Autodesk.SOLRADEX.Common.RbctDotMatrix3d m = new Autodesk.SOLRADEX.Common.RbctDotMatrix3d();
                for (int i = 0; i < 16; i++)
                    m.m[i / 4, i % 4] = double.Parse(xyz[i], CultureInfo.InvariantCulture);
                return m;
            }
            return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? (object)number : text;
        }

        /// <summary>
        /// The source's levels and members marked for the target that holds held: a level at the
        /// elevation of one of the target's is that level, else created; a member of the kind and at
        /// the place (a column's plan point, a beam's or brace's two ends; of columns stacked there, the
        /// pairs of the nearest feet first) of one of the target's is that member, its section or
        /// material updated where they differ, else created; a member of the target's that the source
        /// lacks is erased. The source's other elements are not written.
        /// </summary>
        public static ReferenceModel Mark(ReferenceModel source, ReferenceModel held)
        {
            ReferenceModel written = new ReferenceModel();
            for (int i = 0; i < source.SizeLevel(); i++)
            {
                RefLevel level = source.GetLevel(i);
                RefLevel same = held.LevelArr.FirstOrDefault(l => Math.Abs(l.m_elevation - level.m_elevation) < 0.01);
                if (same != null)
                    level.UnId = same.UnId;
                level.Mark4Create = same == null;
                written.Add(level);
            }
            List<RefFamilyInstance> left = Enumerable.Range(0, held.SizeFamInst()).Select(held.GetFamInstance).ToList();
            // the pairs of a source and a target member at one place, the nearest feet first: each member is that of its first pair
            Dictionary<RefFamilyInstance, RefFamilyInstance> pairs = new Dictionary<RefFamilyInstance, RefFamilyInstance>();
            foreach (var pair in Enumerable.Range(0, source.SizeFamInst()).Select(source.GetFamInstance).SelectMany(m => left.Where(h => h.structuralType == m.structuralType && SamePlace(Ends(h), Ends(m))).Select(h => new { m, h })).OrderBy(p => Math.Abs(Foot(p.h) - Foot(p.m))).ToList())
                if (!pairs.ContainsKey(pair.m) && !pairs.ContainsValue(pair.h))
                    pairs[pair.m] = pair.h;
            for (int i = 0; i < source.SizeFamInst(); i++)
            {
                RefFamilyInstance member = source.GetFamInstance(i);
                RefFamilyInstance same;
                pairs.TryGetValue(member, out same);
                member.Mark4Create = same == null;
                if (same != null)
                {
                    left.Remove(same);
                    member.UnId = same.UnId;
                    member.UpdateSection = Key(same.SectionFT.ft) != Key(member.SectionFT.ft);
                    member.UpdateMaterial = Key(same.MaterialFT.ft) != Key(member.MaterialFT.ft);
                }
                written.Add(member);
            }
            foreach (RefFamilyInstance gone in left)
            {
                gone.Mark4Delete = true;
                written.Add(gone);
            }
            return written;
        }

        /// <summary>A column's foot elevation: its base level's elevation and its offset (0 for a beam or brace).</summary>
        private static double Foot(RefFamilyInstance member)
        {
            RefColumn column = member as RefColumn;
            return column == null ? 0 : (column.baseLevel.LevelRef != null ? column.baseLevel.LevelRef.m_elevation : 0) + column.baseLevel.Offset;
        }

        /// <summary>A member's place: a column's plan point (its foot), a beam's or brace's two ends.</summary>
        private static REX.Common.Geometry.REXxyz[] Ends(RefFamilyInstance member)
        {
            REX.ModelSynch.Data.DataLocation location = member is RefColumn ? ((RefColumn)member).location : member is RefBeam ? ((RefBeam)member).location : ((RefBrace)member).location;
            REX.ModelSynch.Data.DataLocationCurve curve = location as REX.ModelSynch.Data.DataLocationCurve;
            if (curve == null)
                return new[] { ((REX.ModelSynch.Data.DataLocationPoint)location).Point };
            REX.Common.Geometry.REXxyz start = curve.curve.GetEndPoint(0), end = curve.curve.GetEndPoint(1);
            if (member is RefColumn)
                return new[] { start.z <= end.z ? start : end };
            return new[] { start, end };
        }

        private static bool SamePlace(REX.Common.Geometry.REXxyz[] a, REX.Common.Geometry.REXxyz[] b)
        {
            Func<REX.Common.Geometry.REXxyz, REX.Common.Geometry.REXxyz, bool> near = (p, q) => Math.Abs(p.x - q.x) < 0.01 && Math.Abs(p.y - q.y) < 0.01 && (a.Length == 1 || Math.Abs(p.z - q.z) < 0.01);
            if (a.Length != b.Length)
                return false;
            return a.Length == 1 ? near(a[0], b[0]) : (near(a[0], b[0]) && near(a[1], b[1])) || (near(a[0], b[1]) && near(a[1], b[0]));
        }

        /// <summary>A section's or material's name as the hosts compare it: its type name without spaces.</summary>
        private static string Key(REX.ContentGenerator.Families.REXFamilyType type)
        {
            return type == null ? "" : type.TypeName.Replace(" ", "").ToUpperInvariant();
        }

        private static string Report(RefElementBase element)
        {
            string done = element.Mark4Create ? "create" : element.Mark4Delete ? "erase" : (element.UpdateSection ? "section " : "") + (element.UpdateMaterial ? "material" : "");
            string failed = (element.CreationFailed ? " CreationFailed" : "") + (element.DeletionFailed ? " DeletionFailed" : "") + (element.SectionUpdateFailed ? " SectionUpdateFailed" : "") + (element.MaterialUpdateFailed ? " MaterialUpdateFailed" : "");
            return (done.Trim().Length == 0 ? "as held" : done.Trim()) + failed;
        }

        private static IEnumerable<RefElementBase> Elements(ReferenceModel m)
        {
            for (int i = 0; i < m.SizeLevel(); i++) yield return m.GetLevel(i);
            for (int i = 0; i < m.SizeFamInst(); i++) yield return m.GetFamInstance(i);
            for (int i = 0; i < m.SizeFloor(); i++) yield return m.GetFloor(i);
            for (int i = 0; i < m.SizeWall(); i++) yield return m.GetWall(i);
            for (int i = 0; i < m.SizeOpenings(); i++) yield return m.GetOpening(i);
            for (int i = 0; i < m.SizeGroups(); i++) yield return m.GetGroup(i);
        }

        /// <summary>The reference model as printed: its levels and elements, each with its fields.</summary>
        public static string Describe(ReferenceModel m)
        {
            System.Text.StringBuilder text = new System.Text.StringBuilder();
            text.AppendLine("reference model: " + m.SizeLevel() + " levels, " + m.SizeFamInst() + " members, " + m.SizeFloor() + " floors, " + m.SizeWall() + " walls, " + m.SizeOpenings() + " openings");
            foreach (RefElementBase element in Elements(m))
                text.AppendLine("  " + element.GetType().Name + " " + (element.UnId != null ? element.UnId.AsString() : "-") + Fields(element, 0));
            return text.ToString();
        }

        private static string Fields(object owner, int depth)
        {
            string text = "";
            foreach (FieldInfo field in owner.GetType().GetFields(BindingFlags.Public | BindingFlags.Instance).Where(f => f.Name != "UnId"))
                text += " " + field.Name + "=" + Show(field.GetValue(owner), depth);
            // the data classes of the reference model keep some values in properties
            if (owner.GetType().Namespace == "REX.ModelSynch.Data")
                foreach (PropertyInfo property in owner.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.GetIndexParameters().Length == 0))
                    text += " " + property.Name + "=" + Show(property.GetValue(owner, null), depth);
            return text;
        }

        private static string Show(object value, int depth)
        {
            if (value == null)
                return "-";
            if (value is string || value.GetType().IsPrimitive || value.GetType().IsEnum)
                return Convert.ToString(value, CultureInfo.InvariantCulture);
            if (value is REX.Common.Geometry.REXxyz)
            {
                REX.Common.Geometry.REXxyz p = (REX.Common.Geometry.REXxyz)value;
                return string.Format(CultureInfo.InvariantCulture, "({0:0.###},{1:0.###},{2:0.###})", p.x, p.y, p.z);
            }
            if (value.GetType().Namespace == "REX.ContentGenerator.Families")
            {
                // a family type: its family and type names
                FieldInfo family = value.GetType().GetField("FamilyName"), type = value.GetType().GetField("TypeName");
                if (family != null && type != null)
                    return "'" + family.GetValue(value) + ":" + type.GetValue(value) + "'";
            }
            if (value is IEnumerable)
                return "[" + string.Join(" ", ((IEnumerable)value).Cast<object>().Select(v => Show(v, depth + 1))) + "]";
            if (value is REX.ModelSynch.Data.SynCurve)
                return Show(((REX.ModelSynch.Data.SynCurve)value).EndPoint, depth);
            if (depth >= 2)
                return value.GetType().Name;
            string fields = Fields(value, depth + 1);
            return fields.Length == 0 ? value.GetType().Name : "{" + fields.Trim() + "}";
        }

        private static void PrintHost(string host)
        {
            switch (host)
            {
                case "revit":
                    foreach (Autodesk.Revit.DB.Element element in bimApp.ActiveUIDocument.Document.AllElements)
                        Console.WriteLine("  " + BimHost.Describe(element));
                    break;
                case "robot":
                    Console.WriteLine(RobotOM.RobotHost.Describe());
                    break;
                default:
                    foreach (DrawingEntity e in DetailingHost.Current.Database.Entities)
                        Console.WriteLine("  " + e.Id + " " + e.Kind + " '" + (e.Values.ContainsKey("Name") ? e.Values["Name"] : "") + "' " + string.Join(" ", e.Points.Select(p => "(" + string.Join(",", p.Select(v => v.ToString("0.###", CultureInfo.InvariantCulture))) + ")")));
                    break;
            }
        }

        /// <summary>Progress of a run as the host shows it: each stage printed, with its steps counted.</summary>
        private class Progress : ISynchronizationProgress
        {
            private EnumProgressStage stage;
            private int steps;

            public void SetStage(EnumProgressStage stage, int stepCount = 0)
            {
                End();
                this.stage = stage;
                Console.WriteLine("stage " + stage + (stepCount > 0 ? " (" + stepCount + " steps)" : ""));
            }

            public void Step() { steps++; }

            /// <summary>Prints the steps of the last stage.</summary>
            public void Done() { End(); }
            public void Hide() { }
            public void Show() { }

            private void End()
            {
                if (steps > 0)
                    Console.WriteLine("stage " + stage + " done: " + steps + " steps");
                steps = 0;
            }
        }
    }
}
