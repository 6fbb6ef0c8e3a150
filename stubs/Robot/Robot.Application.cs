// Stand-in for the analysis program's application object (RobotOM.RobotApplication), its kernel and
// its project. The program runs once: the host console starts it with RobotApplicationClass.StartRunning,
// and every RobotApplicationClass that a module creates afterwards attaches to that running program and
// shares its project, as a module attaches to the running analysis program.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace RobotOM
{
    public partial class RobotApplicationClass
    {
        private static RobotApplicationClass running;

        private readonly RobotProjectClass project;
        private readonly RobotAppKernelClass kernel;
        private readonly RobotPreferencesClass preferences = new RobotPreferencesClass();
        private readonly RobotComponentFactoryClass factory = new RobotComponentFactoryClass();

        /// <summary>The running program, or null while none runs.</summary>
        public static RobotApplicationClass Running { get { return running; } }

        /// <summary>Starts the program (or returns the one that runs) with an empty project of the given type.</summary>
        public static RobotApplicationClass StartRunning(IRobotProjectType type = IRobotProjectType.I_PT_FRAME_3D)
        {
            if (running == null)
            {
                running = new RobotApplicationClass(new RobotProjectClass());
                running.project.New(type);
                running.Visible = 1;
            }
            return running;
        }

        /// <summary>Ends the running program.</summary>
        public static void StopRunning() { running = null; }

        /// <summary>Attaches to the running program; without one, a program of its own with no project open.</summary>
        public RobotApplicationClass()
            : this(running != null ? running.project : new RobotProjectClass())
        {
            if (running != null)
            {
                Interactive = running.Interactive;
                Visible = running.Visible;
                UserControl = running.UserControl;
            }
        }

        private RobotApplicationClass(RobotProjectClass project)
        {
            this.project = project;
            kernel = new RobotAppKernelClass(project);
            Interactive = 1;
        }

        public RobotProject Project { get { return project; } }
        public RobotAppKernel Kernel { get { return kernel; } }
        public RobotPreferences Preferences { get { return preferences; } }
        public string ProgramVersion { get { return "23.3.0.3434"; } }
        public RobotComponentFactory CmpntFactory { get { return factory; } }
    }

    public partial class RobotAppKernelClass
    {
        private readonly RobotProjectClass project;
        private readonly RobotAppAuthenticateServiceClass service = new RobotAppAuthenticateServiceClass();

        internal RobotAppKernelClass(RobotProjectClass project) { this.project = project; }

        public RobotStructure Structure { get { return project.Structure; } }
        public RobotAppAuthenticateService AuthenticateService { get { return service; } }
    }

    /// <summary>
    /// The kernel's session service: a client says hello and gets its id and the server's id and key, then
    /// opens and closes sessions under its id. A session opens only for a client that said hello.
    /// </summary>
    public partial class RobotAppAuthenticateServiceClass
    {
        private readonly Dictionary<long, HashSet<string>> sessions = new Dictionary<long, HashSet<string>>();
        private readonly long serverId = Environment.TickCount & 0x7fffffff;
        private readonly string key = Guid.NewGuid().ToString("N");
        private long lastClient;

        public int Hello(string client, ref long clientId, ref long serverId, ref string serverKey)
        {
            if (string.IsNullOrEmpty(client)) return 0;
            clientId = ++lastClient;
            sessions[clientId] = new HashSet<string>();
            serverId = this.serverId;
            serverKey = key;
            return 1;
        }

        public int OpenSession(long clientId, string sessionKey)
        {
            HashSet<string> open;
            if (!sessions.TryGetValue(clientId, out open) || string.IsNullOrEmpty(sessionKey)) return 0;
            return open.Add(sessionKey) ? 1 : 0;
        }

        /// <summary>Closes the client's sessions.</summary>
        public void CloseSession(long clientId)
        {
            HashSet<string> open;
            if (sessions.TryGetValue(clientId, out open)) open.Clear();
        }
    }

    public partial class RobotPreferencesClass
    {
        /// <summary>The program's language code (1: English, 33: French, 48: Polish ...), as the host sets it.</summary>
        public static int Language = 1;

        public int GetLanguage(IRobotLanguage kind) { return Language; }

        public string GetDirectory(IRobotDirectory kind)
        {
            return Path.Combine(Path.GetTempPath(), "RobotStandIn", kind.ToString());
        }
    }

    /// <summary>Makes the helper objects that the program hands out by component type.</summary>
    public partial class RobotComponentFactoryClass
    {
        public object Create(IRobotComponentType type)
        {
            switch ((int)type)
            {
                case 41: return new RobotPointsArrayClass();
                case (int)IRobotComponentType.I_CT_GEOMETRY_ANALYSER: return new RobotStructureGeoAnalyserClass();
                case (int)IRobotComponentType.I_CT_PARAM_DEF: return new RobotParamDefClass();
                default: return null;
            }
        }
    }

    /// <summary>Checks and corrects the geometry; the stand-in keeps the node sizes it is told and corrects nothing.</summary>
    public partial class RobotStructureGeoAnalyserClass
    {
        private readonly Dictionary<int, double> nodeSizes = new Dictionary<int, double>();
        private bool collecting;

        public void StartCollectInfo()
        {
            collecting = true;
            nodeSizes.Clear();
        }

        public void StopCollectInfo() { collecting = false; }

        public void SetNodeSize(int node, double size)
        {
            if (collecting) nodeSizes[node] = size;
        }
    }

    /// <summary>
    /// The project: one structure, its joints and its RC components, its preferences. Save/Open write and
    /// read the whole of it to a file of the stand-in's own format (a serialized RobotProjectState).
    /// </summary>
    public partial class RobotProjectClass
    {
        private RobotProjectState state;
        private readonly RobotViewMngrClass views = new RobotViewMngrClass();
        private readonly RobotBackgroundMngrClass backgrounds = new RobotBackgroundMngrClass();
        private readonly RobotPrintEngineClass print = new RobotPrintEngineClass();

        internal RobotProjectClass() { state = null; }

        private RobotProjectState State
        {
            get
            {
                if (state == null) throw new InvalidOperationException("No project is open.");
                return state;
            }
        }

        public string Name { get { return state == null ? "" : Path.GetFileNameWithoutExtension(state.FileName ?? "") ; } }
        public string FileName { get { return state == null ? "" : state.FileName ?? ""; } }
        public RobotStructure Structure { get { return State.Structure; } }
        public RobotProjectPreferences Preferences { get { return State.Preferences; } }
        public RJointConnectionServer Connections { get { return State.Connections; } }
        public RobotProjectComponentMngr ComponentMngr { get { return State.Components; } }
        public RobotCalcEngine CalcEngine { get { return State.CalcEngine; } }
        public RobotViewMngr ViewMngr { get { return views; } }
        public RobotStructuralAxisGridMngr AxisMngr { get { return State.AxisGrids; } }
        public RobotBackgroundMngr Backgrounds { get { return backgrounds; } }
        public RobotPrintEngine PrintEngine { get { return print; } }

        public void New(IRobotProjectType type) { state = new RobotProjectState(type); }

        public void Open(string path)
        {
            using (var stream = File.OpenRead(path))
                state = (RobotProjectState)new BinaryFormatter().Deserialize(stream);
            state.FileName = path;
        }

        public void SaveAs(string path)
        {
            State.FileName = path;
            using (var stream = File.Create(path))
                new BinaryFormatter().Serialize(stream, State);
        }

        public void Close() { state = null; }

        /// <summary>A new project from a template: a project file of the stand-in's format, not kept as its file.</summary>
        public void NewFromTemplate(string path)
        {
            Open(path);
            state.FileName = null;
        }

        /// <summary>Saves in another format; the stand-in has only its own, which it writes whatever the format asked.</summary>
        public void SaveToFormat(int format, string path)
        {
            string file = State.FileName;
            SaveAs(path);
            State.FileName = file;
        }
    }

    /// <summary>All that a project file holds.</summary>
    [Serializable]
    internal class RobotProjectState
    {
        public RobotProjectState(IRobotProjectType type)
        {
            Type = type;
            Structure = new RobotStructureClass();
            Preferences = new RobotProjectPreferencesClass();
            Structure.LabelServer.Databases = (RobotSectionDatabaseListClass)Preferences.SectionsActive;
            Connections = new RJointConnectionServerClass();
            Components = new RobotProjectComponentMngrClass();
            CalcEngine = new RobotCalcEngineClass();
            AxisGrids = new RobotStructuralAxisGridMngrClass();
        }

        public string FileName;
        public IRobotProjectType Type;
        public RobotStructureClass Structure;
        public RobotProjectPreferencesClass Preferences;
        public RJointConnectionServerClass Connections;
        public RobotProjectComponentMngrClass Components;
        public RobotCalcEngineClass CalcEngine;
        public RobotStructuralAxisGridMngrClass AxisGrids;
    }
}
