// Stand-in for the analysis program's own side: the section and bolt databases installed with it, and what
// the user does in the program before a module runs (open a model, pick objects, open a joint or an RC
// member for design). The host console that reads a model file calls these to start the running program
// and fill it; the modules then reach the same program through RobotOM as usual (new
// RobotApplicationClass() attaches to it).
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;

namespace RobotOM
{
    public static class RobotHost
    {
        /// <summary>
        /// Starts the program (once) with a new project of the type and returns it. The program comes with its
        /// section and bolt databases installed (InstallDatabases); a new project searches every installed
        /// section database.
        /// </summary>
        public static RobotApplicationClass Start(IRobotProjectType type = IRobotProjectType.I_PT_FRAME_3D)
        {
            bool starting = RobotApplicationClass.Running == null;
            InstallDatabases();
            RobotApplicationClass application = RobotApplicationClass.StartRunning(type);
            var installed = RobotSectionDatabaseListClass.Installed;
            if (starting)
                for (int i = 1; i <= installed.Count; i++) application.Project.Preferences.SectionsActive.Add(installed.Get(i));
            return application;
        }

        /// <summary>The shape code of a tube, as the modules read it (027's round sections).</summary>
        private const IRobotBarSectionShapeType TubeShape = (IRobotBarSectionShapeType)36;

        private static bool databasesInstalled;

        /// <summary>
        /// Installs, once, the databases that the program ships with, from the catalogue of the program's
        /// content generator (its Sections.xml and Bolts.xml; a file of the name in REX.ContentGenerator/Data
        /// beside the program's assembly takes the place of the one embedded in it): each section database
        /// under its name, each section under its name and its alias with its shape, height, width and
        /// thicknesses (m); the bolts (diameters in m) and bolt classes of the first bolt database.
        /// </summary>
        private static void InstallDatabases()
        {
            if (databasesInstalled) return;
            databasesInstalled = true;
            XDocument sections = Catalogue("Sections.xml"), bolts = Catalogue("Bolts.xml");
            if (sections != null)
                foreach (XElement database in sections.Root.Elements("Database"))
                    foreach (XElement section in database.Elements("Section"))
                    {
                        var data = (RobotBarSectionDataClass)AddDatabaseSection((string)database.Attribute("Name"), (string)section.Attribute("Name"));
                        string shape = (string)section.Attribute("Shape");
                        data.Name = (string)section.Attribute("Name");
                        data.ShapeType = shape == "I" ? IRobotBarSectionShapeType.I_BSST_IPE : shape == "T" ? IRobotBarSectionShapeType.I_BSST_TEE : shape == "Phi" || shape == "CHS" ? TubeShape : IRobotBarSectionShapeType.I_BSST_UNKNOWN;
                        data.SetValue(IRobotBarSectionDataValue.I_BSDV_H, (double?)section.Attribute("h") ?? 0);
                        data.SetValue(IRobotBarSectionDataValue.I_BSDV_B, (double?)section.Attribute("b") ?? 0);
                        data.SetValue(IRobotBarSectionDataValue.I_BSDV_TW, (double?)section.Attribute("tw") ?? 0);
                        data.SetValue(IRobotBarSectionDataValue.I_BSDV_TF, (double?)section.Attribute("tf") ?? 0);
                        if (section.Attribute("Alias") != null)
                            ((RobotSectionDatabaseClass)RobotSectionDatabaseListClass.Installed.GetDatabase(RobotSectionDatabaseListClass.Installed.Find((string)database.Attribute("Name")))).Sections[(string)section.Attribute("Alias")] = data;
                    }
            XElement boltDatabase = bolts == null ? null : bolts.Root.Elements("Database").FirstOrDefault();
            if (boltDatabase != null)
            {
                foreach (XElement boltClass in boltDatabase.Elements("BoltClass")) RJointBoltDatabase.Classes.Add((string)boltClass.Attribute("Symbol"));
                foreach (XElement bolt in boltDatabase.Elements("Bolt"))
                {
                    RJointBoltDatabase.Names.Add((string)bolt.Attribute("Symbol"));
                    RJointBoltDatabase.Diameters.Add((double)bolt.Attribute("Diameter"));
                }
            }
        }

        /// <summary>The content generator's data file of the name, null where the program's assembly is not beside the stand-in.</summary>
        private static XDocument Catalogue(string fileName)
        {
            Assembly program;
            try { program = Assembly.Load("REX"); }
            catch (IOException) { return null; }
            string beside = Path.Combine(Path.Combine(Path.Combine(Path.GetDirectoryName(program.Location) ?? "", "REX.ContentGenerator"), "Data"), fileName);
            if (File.Exists(beside)) return XDocument.Load(beside);
            using (Stream stream = program.GetManifestResourceStream("REX.ContentGenerator.Data." + fileName))
                return stream == null ? null : XDocument.Load(stream);
        }

        /// <summary>The running program.</summary>
        public static RobotApplicationClass Application
        {
            get
            {
                if (RobotApplicationClass.Running == null) throw new InvalidOperationException("The program is not running: call RobotHost.Start first.");
                return RobotApplicationClass.Running;
            }
        }

        public static RobotStructure Structure { get { return Application.Project.Structure; } }

        public static RobotNode AddNode(int number, double x, double y, double z)
        {
            Structure.Nodes.Create(number, x, y, z);
            return Structure.Nodes.Get(number);
        }

        /// <summary>Adds a bar; section and material, when given, are label names (see AddLabel).</summary>
        public static RobotBar AddBar(int number, int startNode, int endNode, string section = null, string material = null)
        {
            Structure.Bars.Create(number, startNode, endNode);
            var bar = Structure.Bars.Get(number);
            if (!string.IsNullOrEmpty(section)) bar.SetLabel(IRobotLabelType.I_LT_BAR_SECTION, section);
            if (!string.IsNullOrEmpty(material)) bar.SetLabel(IRobotLabelType.I_LT_MATERIAL, material);
            return bar;
        }

        /// <summary>Adds an object (panel, contour) from its points, given as x, y, z triples.</summary>
        public static RobotObjObject AddObject(int number, params double[] xyz)
        {
            var points = new RobotPointsArrayClass();
            for (int i = 0; i + 2 < xyz.Length; i += 3) points.Set(i / 3 + 1, xyz[i], xyz[i + 1], xyz[i + 2]);
            Structure.Objects.CreateContour(number, points);
            return Structure.Objects.Get(number);
        }

        /// <summary>Stores a label of the type and name and returns it; its Data (RobotBarSectionData, RobotMaterialData, RobotNodeSupportData ...) is filled by the caller.</summary>
        public static RobotLabel AddLabel(IRobotLabelType type, string name)
        {
            var label = Structure.Labels.Create(type, name);
            Structure.Labels.Store(label);
            return label;
        }

        /// <summary>Adds a section to a database installed with the program (made once) and returns its data, filled by the caller.</summary>
        public static RobotBarSectionData AddDatabaseSection(string database, string name)
        {
            var installed = RobotSectionDatabaseListClass.Installed;
            var section = new RobotBarSectionDataClass();
            ((RobotSectionDatabaseClass)installed.GetDatabase(installed.Add(database))).Sections[name] = section;
            return section;
        }

        /// <summary>Gives the label to the objects of the list text ("1to4 7").</summary>
        public static void SetLabel(IRobotObjectType objects, string list, IRobotLabelType type, string name)
        {
            var selection = Structure.Selections.Create(objects);
            selection.FromText(list);
            switch (objects)
            {
                case IRobotObjectType.I_OT_NODE: Structure.Nodes.SetLabel(selection, type, name); break;
                case IRobotObjectType.I_OT_BAR: Structure.Bars.SetLabel(selection, type, name); break;
                default:
                    for (int i = 1; i <= selection.Count; i++)
                        if (Structure.Objects.Exist(selection.Get(i)) == 1) Structure.Objects.Get(selection.Get(i)).SetLabel(type, name);
                    break;
            }
        }

        public static RobotSimpleCase AddCase(int number, string name, IRobotCaseNature nature = IRobotCaseNature.I_CN_EXPLOATATION)
        {
            return Structure.Cases.CreateSimple(number, name, nature, IRobotCaseAnalizeType.I_CAT_STATIC_LINEAR);
        }

        /// <summary>Picks objects of the type, as the user does before starting a module ("all" picks all).</summary>
        public static void Select(IRobotObjectType type, string list)
        {
            Structure.Selections.Get(type).FromText(list);
        }

        /// <summary>
        /// Stores a joint (new RJointKneeClass(), RJointBeamColumnClass() ...) under the number, at the node,
        /// between the bars, and returns it to be filled; its members' profiles take the bars' sections and
        /// materials, the main member (column, girder) from the first bar, the beams from the others, a
        /// column base its column length from its column bar (SetLengths), and
        /// the angles that the bars make in the joint (RJointConnectionBase.SetAngles), and the members that
        /// the bars make present are there (SetPresent: a beam on the left, a diagonal, a post).
        /// </summary>
        public static T AddJoint<T>(T joint, int number, IRJointConnectionType type, int node, params int[] bars) where T : RJointConnectionBase
        {
            var server = (RJointConnectionServerClass)Application.Project.Connections;
            var info = (RJointConnectionInfoClass)server.CreateInfo();
            info.Number = number;
            info.Type = type;
            info.Node = node;
            info.Name = "Joint " + number;
            foreach (int b in bars) info.Elements.AddOne(b);
            RJointProfile[] profiles = joint.BarProfiles;
            for (int i = 0; i < bars.Length && i < profiles.Length; i++)
            {
                if (profiles[i] == null) continue;
                // the profile of each member that the joint joins carries its bar's section and material
                var bar = Structure.Bars.Get(bars[i]);
                profiles[i].BarNumber = bars[i];
                profiles[i].Section = bar.GetLabelName(IRobotLabelType.I_LT_BAR_SECTION);
                profiles[i].Material = bar.GetLabelName(IRobotLabelType.I_LT_MATERIAL);
            }
            joint.SetAngles(bars.Select(b => Away(b, node)).ToArray());
            joint.SetPresent(bars.Length);
            joint.SetLengths(bars.Select(Length).ToArray());
            server.Store(info, (RJointConnection)(object)joint);
            return joint;
        }

        /// <summary>The bar's length, from its start node to its end node.</summary>
        private static double Length(int bar)
        {
            var b = Structure.Bars.Get(bar);
            RobotNode from = Structure.Nodes.Get(b.StartNode), to = Structure.Nodes.Get(b.EndNode);
            return Math.Sqrt((to.X - from.X) * (to.X - from.X) + (to.Y - from.Y) * (to.Y - from.Y) + (to.Z - from.Z) * (to.Z - from.Z));
        }

        /// <summary>The unit direction of the bar from the node to its other end.</summary>
        private static double[] Away(int bar, int node)
        {
            var b = Structure.Bars.Get(bar);
            RobotNode from = Structure.Nodes.Get(node), to = Structure.Nodes.Get(b.StartNode == node ? b.EndNode : b.StartNode);
            double[] d = { to.X - from.X, to.Y - from.Y, to.Z - from.Z };
            double length = Math.Sqrt(d[0] * d[0] + d[1] * d[1] + d[2] * d[2]);
            return d.Select(c => c / length).ToArray();
        }

        /// <summary>Opens the joint for editing: the connection modules work on it (number -1).</summary>
        public static void OpenJoint(int number)
        {
            ((RJointConnectionServerClass)Application.Project.Connections).SetCurrent(number);
        }

        /// <summary>Adds an RC member (beam, column, footing) of the project and makes it the one open for design.</summary>
        public static object AddRCMember(IRobotProjectComponentType type, string name, string fromList = null)
        {
            var manager = Application.Project.ComponentMngr;
            var data = manager.Create(type, name, manager.StdLevelName).Data;
            var member = data as RCMemberBase;
            if (member != null)
            {
                if (!string.IsNullOrEmpty(fromList))
                {
                    if (data is bsf.RCFoot) ((bsf.RCFoot)data).CreateFromNodes(fromList);
                    else if (data is bcl.RCColumn) ((bcl.RCColumn)data).CreateFromBars(fromList);
                    else if (data is bbm.RCBeam) ((bbm.RCBeam)data).CreateFromBars(fromList);
                }
                member.Activate();
            }
            return data;
        }

        public static RobotStorey AddStorey(string name, double level, double height, string objects)
        {
            var storey = Structure.Storeys.Create(name);
            storey.Level = level;
            storey.Height = height;
            storey.Objects = objects ?? "";
            return storey;
        }

        /// <summary>Stores the forces read with the model at a relative position (0..1) of a bar for a case.</summary>
        public static void AddBarForces(int bar, int caseNumber, double position, double fx, double fy, double fz, double mx, double my, double mz)
        {
            ((RobotResultServerClass)Structure.Results).StoreBarForces(bar, caseNumber, position, fx, fy, fz, mx, my, mz);
        }

        /// <summary>Stores a result value read with the model, as RobotUniversalResultAccess reads it back.</summary>
        public static void AddResult(int resultId, int node, int bar, int panel, int calcPoint, int caseNumber, double value)
        {
            ((RobotResultServerClass)Structure.Results).StoreValue(resultId, node, bar, panel, calcPoint, caseNumber, value);
        }

        /// <summary>Sets the active design code of a kind (steel, RC, joints ...).</summary>
        public static void SetCode(IRobotCodeType type, string code) { Application.Project.Preferences.SetActiveCode(type, code); }

        /// <summary>Lists what the project holds, for the host's report after a run.</summary>
        public static string Describe()
        {
            var s = Structure;
            var joints = (RJointConnectionServerClass)Application.Project.Connections;
            return string.Format("nodes {0}, bars {1}, objects {2}, cases {3}, joints {4}",
                s.Nodes.GetAll().Count, s.Bars.GetAll().Count, s.Objects.GetAll().Count, ((RobotCaseServerClass)s.Cases).Count, joints.GetAllNumbers().Count);
        }
    }
}
