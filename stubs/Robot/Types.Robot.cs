// Stand-in for the analysis program's object model (RobotOM): the application, its project and the
// structure, held in memory. Only the members that this project's files call are here.
// Members with no body here are plain stored values (what a caller writes is what it reads back);
// the members that do work are in the partial classes of the Robot.*.cs files.
using System;
using System.Collections.Generic;

namespace RobotOM
{
    public enum IRobotBackgroundVisibilityRangeType
    {
    }

    public enum IRobotBarEndReleaseValue
    {
        I_BERV_NONE = 0,
        I_BERV_STD = 1,
    }

    /// <summary>
    /// Declares no members, unlike the program's type library, where this enum names its values;
    /// here, code can reach a value only by casting a number or by using the default 0. The same
    /// holds for the other memberless enums in this file.
    /// </summary>
    public enum IRobotBarOffsetAutoPosition
    {
    }

    public enum IRobotBarSectionConcreteDataValue
    {
    }

    public enum IRobotBarSectionDataValue
    {
        I_BSDV_B = 0,
        I_BSDV_B2 = 1,
        I_BSDV_H = 2,
        I_BSDV_R = 3,
        I_BSDV_R1 = 4,
        I_BSDV_R2 = 5,
        I_BSDV_TF = 6,
        I_BSDV_TW = 7,
        I_BSDV_AX = 8,
        I_BSDV_IX = 9,
        I_BSDV_IY = 10,
        I_BSDV_IZ = 11,
    }

    public enum IRobotBarSectionNonstdDataValue
    {
        I_BSNDV_A = 0,
        I_BSNDV_T = 1,
        I_BSNDV_VALUE1 = 2,
        I_BSNDV_VALUE2 = 3,
        I_BSNDV_VALUE3 = 4,
        I_BSNDV_VALUE4 = 5,
        I_BSNDV_YI = 6,
        I_BSNDV_ZI = 7,
    }

    /// <summary>The program's section shape codes (the channel family 37-40 as the modules' comments give them).</summary>
    public enum IRobotBarSectionShapeType
    {
        I_BSST_UNKNOWN = 0,
        I_BSST_UPN = 37,
        I_BSST_UPE = 38,
        I_BSST_CEE = 39,
        I_BSST_CHANNEL = 40,
        I_BSST_TEE = 41,
        I_BSST_IPE = 42,
        I_BSST_SOLID = 43,
    }

    public enum IRobotBarTensionCompression
    {
        I_BTC_COMPRESSION_ONLY = 0,
        I_BTC_TENSION_COMPRESSION = 1,
        I_BTC_TENSION_ONLY = 2,
    }

    public enum IRobotCaseAnalizeType
    {
        I_CAT_COMB = 0,
        I_CAT_STATIC_LINEAR = 1,
    }

    public enum IRobotCaseNature
    {
        I_CN_EXPLOATATION = 0,
    }

    public enum IRobotCodeType
    {
        IRobotCodeConnectionSteelJoint = 0,
        I_CT_CODE_COMBINATIONS = 1,
        I_CT_FOUNDATIONS_DESIGN = 2,
        I_CT_GENERAL_TYPE = 3,
        I_CT_MOVING_LOADS = 4,
        I_CT_RC_REAL_REINF = 5,
        I_CT_RC_THEORETICAL_REINF = 6,
        I_CT_REINFORCED_CONCRETE = 7,
        I_CT_SEISMIC_LOADS = 8,
        I_CT_SNOW_WIND_LOADS = 9,
        I_CT_STEEL = 10,
        I_CT_STEEL_CONNECTIONS = 11,
        I_CT_STEEL_JOINT = 12,
        I_CT_STEEL_STRUCTURES = 13,
        I_CT_TIMBER_STRUCTURES = 14,
        I_RCT_PLASTICAL = 15,
    }

    public enum IRobotCombinationType
    {
        I_CT_SLS = 0,
        I_CT_ULS = 1,
    }

    public enum IRobotComponentType
    {
        I_CT_GEOMETRY_ANALYSER = 43,
        I_CT_PARAM_DEF = 44,
    }

    public enum IRobotDatabaseType
    {
        I_DBT_BARDATABASE_XML = 0,
    }

    public enum IRobotDirectory
    {
        I_DIR_PROJECTS = 0,
    }

    public enum IRobotGeoCoordinateAxis
    {
        I_GCA_NONE = 0,
        I_GCA_Z = 1,
    }

    public enum IRobotGeoCoordinateSystem
    {
        I_GCS_GLOBAL = 0,
        I_GCS_LOCAL = 1,
    }

    public enum IRobotLabelType
    {
        I_LT_SUPPORT = 0,
        I_LT_BAR_SECTION = 1,
        I_LT_BAR_RELEASE = 2,
        I_LT_BAR_OFFSET = 3,
        I_LT_MATERIAL = 4,
        I_LT_BAR_CABLE = 5,
        I_LT_BAR_ELASTIC_GROUND = 6,
        I_LT_BAR_END_BRACKET = 7,
        I_LT_BAR_GEO_IMPERFECTIONS = 8,
        I_LT_BAR_NONLINEAR_HINGE = 9,
        I_LT_PANEL_THICKNESS = 11,
        I_LT_PANEL_REINFORCEMENT = 12,
        I_LT_PANEL_CALC_MODEL = 13,
        I_LT_NODE_RIGID_LINK = 14,
        I_LT_MEMBER_TYPE = 16,
        I_LT_CLADDING = 22,
    }

    public enum IRobotLanguage
    {
        I_L_DATA = 0,
    }

    public enum IRobotLoadRecordType
    {
        I_LRT_BAR_FORCE_CONCENTRATED = 0,
        I_LRT_BAR_TRAPEZOIDALE = 1,
        I_LRT_DEAD = 2,
        I_LRT_LINEAR_3D = 3,
        I_LRT_POINT_AUXILIARY = 4,
        I_LRT_NODE_FORCE = 5,
        I_LRT_IN_CONTOUR = 6,
    }

    public enum IRobotMaterialType
    {
        I_MT_ALL = 0,
        I_MT_ALUMINIUM = 1,
        I_MT_CONCRETE = 2,
        I_MT_GENERIC = 3,
        I_MT_GLULAM = 4,
        I_MT_OTHER = 5,
        I_MT_STEEL = 6,
        I_MT_STEELWORKS = 7,
        I_MT_TIMBER = 8,
    }

    public enum IRobotNodeSupportFixingDirection
    {
        I_NSFD_RX = 0,
        I_NSFD_RY = 1,
        I_NSFD_RZ = 2,
        I_NSFD_UX = 3,
        I_NSFD_UY = 4,
        I_NSFD_UZ = 5,
    }

    public enum IRobotObjectStructuralType
    {
        I_OST_BEAM = 1,
        I_OST_COLUMN = 2,
    }

    public enum IRobotObjectType
    {
        I_OT_GEOMETRY = -2,
        I_OT_NODE = 0,
        I_OT_BAR = 1,
        I_OT_FINITE_ELEMENT = 2,
        I_OT_OBJECT = 3,
    }

    public enum IRobotPanelCalcModelDiaphragm
    {
    }

    public enum IRobotPanelCalcModelFinElemType
    {
    }

    public enum IRobotPanelCalcModelLoadTransfer
    {
    }

    public enum IRobotParamValueType
    {
        I_PVT_INT = 0,
        I_PVT_REAL = 1,
        I_PVT_STRING = 2,
        I_PV_INT = 3,
    }

    public enum IRobotPredefinedSelection
    {
    }

    public enum IRobotProjectComponentType
    {
        I_PCT_RCBEAM = 3,
        I_PCT_RCCOLUMN = 4,
        I_PCT_RCFOOT = 5,
    }

    public enum IRobotProjectType
    {
        I_PT_COMPOSITERC_COLUMN_NODE = 0,
        I_PT_FRAME_3D = 1,
        I_PT_REINFORCEDCONCRETEBASE = 2,
        I_PT_REINFORCEDCONCRETENODE = 3,
    }

    public enum IRobotRedrawFlags
    {
        I_RF_REINITZOOM = 0,
    }

    public enum IRobotStructuralAxisGridType
    {
        I_AGT_CARTESIAN = 0,
    }

    public enum IRobotThicknessHomoType
    {
        I_THT_CONSTANT = 0,
    }

    public enum IRobotThicknessType
    {
        I_TT_HOMOGENEOUS = 0,
        I_TT_ORTHOTROPIC = 1,
    }

    public enum IRobotThicknessUpliftType
    {
    }

    // the unit types that the engine's unit categories name (010's UnitsSynchronizer takes the category's
    // name as a unit type of the program)
    public enum IRobotUnitType
    {
        Length, StructureDim, Station, Elevation, Coordinate, SectionDim, SectionDiam, ConnectionDim, CoverChar, Spacing,
        Displacement, SectionChar, Surface, Volume, Angle, Force, ForceDistLen, SurfForce, Moment, Stress, Pressure,
        Mass, Percent, Coefficient, Number
    }

    public enum IRobotBarSectionType
    {
    }

    public enum IRobotViewProjection
    {
        I_VP_3DXYZ = 3,
        I_VP_RENDERED = 100,
    }

    public enum IRobotViewDisplayAttributes
    {
        I_VDA_AXES = 1,
    }

    public interface IRobotApplication
    {
        RobotProject Project { get; }
        RobotAppKernel Kernel { get; }
        RobotPreferences Preferences { get; }
        int Interactive { get; set; }
        int Visible { get; set; }
        bool UserControl { get; set; }
        string ProgramVersion { get; }
        RobotComponentFactory CmpntFactory { get; }
    }

    public interface RobotApplication : IRobotApplication
    {
    }

    [Serializable]
    public partial class RobotApplicationClass : RobotApplication
    {
        public int Interactive { get; set; }
        public int Visible { get; set; }
        public bool UserControl { get; set; }
    }

    public interface IRobotAppKernel
    {
        RobotStructure Structure { get; }
        RobotAppAuthenticateService AuthenticateService { get; }
    }

    public interface RobotAppKernel : IRobotAppKernel
    {
    }

    [Serializable]
    public partial class RobotAppKernelClass : RobotAppKernel
    {
    }

    public interface IRobotAppAuthenticateService
    {
        int Hello(string client, ref long clientId, ref long serverId, ref string serverKey);
        int OpenSession(long clientId, string sessionKey);
        void CloseSession(long clientId);
    }

    public interface RobotAppAuthenticateService : IRobotAppAuthenticateService
    {
    }

    [Serializable]
    public partial class RobotAppAuthenticateServiceClass : RobotAppAuthenticateService
    {
    }

    public interface IRobotPreferences
    {
        int GetLanguage(IRobotLanguage kind);
        string GetDirectory(IRobotDirectory kind);
    }

    public interface RobotPreferences : IRobotPreferences
    {
    }

    [Serializable]
    public partial class RobotPreferencesClass : RobotPreferences
    {
    }

    public interface IRobotComponentFactory
    {
        object Create(IRobotComponentType type);
    }

    public interface RobotComponentFactory : IRobotComponentFactory
    {
    }

    [Serializable]
    public partial class RobotComponentFactoryClass : RobotComponentFactory
    {
    }

    public interface IRobotProject
    {
        string Name { get; }
        string FileName { get; }
        RobotStructure Structure { get; }
        RobotProjectPreferences Preferences { get; }
        RJointConnectionServer Connections { get; }
        RobotProjectComponentMngr ComponentMngr { get; }
        RobotCalcEngine CalcEngine { get; }
        RobotViewMngr ViewMngr { get; }
        RobotStructuralAxisGridMngr AxisMngr { get; }
        RobotBackgroundMngr Backgrounds { get; }
        RobotPrintEngine PrintEngine { get; }
        void New(IRobotProjectType type);
        void Open(string path);
        void SaveAs(string path);
        void Close();
        void NewFromTemplate(string path);
        void SaveToFormat(int format, string path);
    }

    public interface RobotProject : IRobotProject
    {
    }

    [Serializable]
    public partial class RobotProjectClass : RobotProject
    {
    }

    public interface IRobotStructure
    {
        RobotNodeServer Nodes { get; }
        RobotBarServer Bars { get; }
        RobotObjObjectServer Objects { get; }
        RobotCaseServer Cases { get; }
        RobotLabelServer Labels { get; }
        RobotSelectionFactory Selections { get; }
        RobotResultServer Results { get; }
        RobotStoreyMngr Storeys { get; }
        RobotFiniteElementServer FiniteElems { get; }
        RobotGroupServer GroupObjects { get; }
        RobotParamServer ExtParams { get; }
        RobotStructureCache CreateCache();
        void ApplyCache(RobotStructureCache cache);
        void Clear();
        void Merge(RobotStructureMergeData data, RobotNamesArray names);
    }

    public interface RobotStructure : IRobotStructure
    {
    }

    [Serializable]
    public partial class RobotStructureClass : RobotStructure
    {
    }

    public interface IRobotDataObject
    {
        int Number { get; }
        int UniqueId { get; }
        string NameTemplate { get; set; }
        IRobotLabel GetLabel(IRobotLabelType type);
        string GetLabelName(IRobotLabelType type);
        int HasLabel(IRobotLabelType type);
        void SetLabel(IRobotLabelType type, string name);
    }

    public interface RobotDataObject : IRobotDataObject
    {
    }

    [Serializable]
    public partial class RobotDataObjectClass : RobotDataObject
    {
        public string NameTemplate { get; set; } = "";
    }

    public interface IRobotNode : IRobotDataObject
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
    }

    public interface RobotNode : IRobotNode
    {
    }

    [Serializable]
    public partial class RobotNodeClass : RobotDataObjectClass, RobotNode
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    public interface IRobotBar : IRobotDataObject
    {
        int StartNode { get; set; }
        int EndNode { get; set; }
        double Gamma { get; set; }
        bool ReversedSection { get; set; }
        bool IsSuperBar { get; set; }
        bool InactiveBar { get; set; }
        bool TrussBar { get; set; }
        IRobotBarTensionCompression TensionCompression { get; set; }
        IRobotObjectStructuralType StructuralType { get; set; }
        RobotBarEnd Start { get; }
        RobotBarEnd End { get; }
        bool ShearForces { get; set; }
        void GetLocalMtx(ref double xx, ref double xy, ref double xz, ref double yx, ref double yy, ref double yz, ref double zx, ref double zy, ref double zz);
        RobotSelection GetSimpleBars();
    }

    public interface RobotBar : IRobotBar
    {
    }

    [Serializable]
    public partial class RobotBarClass : RobotDataObjectClass, RobotBar
    {
        public int StartNode { get; set; }
        public int EndNode { get; set; }
        public double Gamma { get; set; }
        public bool ReversedSection { get; set; }
        public bool IsSuperBar { get; set; }
        public bool InactiveBar { get; set; }
        public bool TrussBar { get; set; }
        public IRobotBarTensionCompression TensionCompression { get; set; } = IRobotBarTensionCompression.I_BTC_TENSION_COMPRESSION; // a bar works both ways unless set otherwise
        public IRobotObjectStructuralType StructuralType { get; set; }
        public bool ShearForces { get; set; }
    }

    public interface IRobotBarEnd
    {
        int Node { get; }
        string GetLabelName(IRobotLabelType type);
        int HasLabel(IRobotLabelType type);
    }

    public interface RobotBarEnd : IRobotBarEnd
    {
    }

    [Serializable]
    public partial class RobotBarEndClass : RobotBarEnd
    {
    }

    public interface IRobotObjObject : IRobotDataObject
    {
        IRobotObjectStructuralType StructuralType { get; set; }
        string FiniteElems { get; set; }
        RobotObjPartMain Main { get; }
        int PartsCount { get; }
        RobotObjPart GetPart(int index);
        void Initialize();
        void Update();
        RobotObjMesh Mesh { get; }
    }

    public interface RobotObjObject : IRobotObjObject
    {
    }

    [Serializable]
    public partial class RobotObjObjectClass : RobotDataObjectClass, RobotObjObject
    {
        public IRobotObjectStructuralType StructuralType { get; set; }
        public string FiniteElems { get; set; } = "";
    }

    public interface IRobotObjPartMain
    {
        RobotObjAttributes Attribs { get; }
        object Geometry { get; set; }
        RobotObjEdgeCollection Edges { get; }
        RobotPointsArray DefPoints { get; }
    }

    public interface RobotObjPartMain : IRobotObjPartMain
    {
    }

    [Serializable]
    public partial class RobotObjPartMainClass : RobotObjPartMain
    {
        public object Geometry { get; set; }
    }

    public interface IRobotObjPart
    {
        RobotObjAttributes Attribs { get; }
    }

    public interface RobotObjPart : IRobotObjPart
    {
    }

    [Serializable]
    public partial class RobotObjPartClass : RobotObjPart
    {
    }

    public interface IRobotObjAttributes
    {
        bool Meshed { get; set; }
        string GetLabelName(IRobotLabelType type);
        int HasLabel(IRobotLabelType type);
        void SetLabel(IRobotLabelType type, string name);
    }

    public interface RobotObjAttributes : IRobotObjAttributes
    {
    }

    [Serializable]
    public partial class RobotObjAttributesClass : RobotObjAttributes
    {
        public bool Meshed { get; set; }
    }

    public interface IRobotObjEdge
    {
        IRobotCollection Path { get; }
        void SetLabel(IRobotLabelType type, string name);
    }

    public interface RobotObjEdge : IRobotObjEdge
    {
    }

    [Serializable]
    public partial class RobotObjEdgeClass : RobotObjEdge
    {
    }

    public interface IRobotNodeServer
    {
        int FreeNumber { get; }
        void Create(int number, double x, double y, double z);
        int Exist(int number);
        RobotNode Get(int number);
        IRobotCollection GetAll();
        IRobotCollection GetMany(IRobotSelection selection);
        void SetLabel(IRobotSelection selection, IRobotLabelType type, string name);
        RobotNodeRigidLinkServer RigidLinks { get; }
    }

    public interface RobotNodeServer : IRobotNodeServer
    {
    }

    [Serializable]
    public partial class RobotNodeServerClass : RobotNodeServer
    {
    }

    public interface IRobotNodeRigidLinkServer
    {
        void Set(int master, string slaves, string label);
    }

    public interface RobotNodeRigidLinkServer : IRobotNodeRigidLinkServer
    {
    }

    [Serializable]
    public partial class RobotNodeRigidLinkServerClass : RobotNodeRigidLinkServer
    {
    }

    public interface IRobotBarServer
    {
        int FreeNumber { get; }
        void Create(int number, int startNode, int endNode);
        int Exist(int number);
        RobotBar Get(int number);
        IRobotCollection GetAll();
        IRobotCollection GetMany(IRobotSelection selection);
        int FindWithId(int uniqueId);
        void SetLabel(IRobotSelection selection, IRobotLabelType type, string name);
        void SetStructuralType(string bars, IRobotObjectStructuralType type);
    }

    public interface RobotBarServer : IRobotBarServer
    {
    }

    [Serializable]
    public partial class RobotBarServerClass : RobotBarServer
    {
    }

    public interface IRobotObjObjectServer
    {
        bool AutoRecalcHoles { get; set; }
        int FreeNumber { get; }
        RobotObjObject Create(int number);
        void CreateContour(int number, RobotPointsArray points);
        void CreatePolyline(int number, RobotPointsArray points);
        int Exist(int number);
        RobotObjObject Get(int number);
        IRobotCollection GetAll();
        IRobotCollection GetMany(IRobotSelection selection);
        int FindWithId(int uniqueId);
    }

    public interface RobotObjObjectServer : IRobotObjObjectServer
    {
    }

    [Serializable]
    public partial class RobotObjObjectServerClass : RobotObjObjectServer
    {
        public bool AutoRecalcHoles { get; set; }
    }

    public interface IRobotFiniteElementServer
    {
        IRobotCollection GetMany(IRobotSelection selection);
    }

    public interface RobotFiniteElementServer : IRobotFiniteElementServer
    {
    }

    [Serializable]
    public partial class RobotFiniteElementServerClass : RobotFiniteElementServer
    {
    }

    public interface IRobotFiniteElement
    {
        int Number { get; set; }
        RobotFiniteElementNodes Nodes { get; set; }
    }

    public interface RobotFiniteElement : IRobotFiniteElement
    {
    }

    [Serializable]
    public partial class RobotFiniteElementClass : RobotFiniteElement
    {
        public int Number { get; set; }
        public RobotFiniteElementNodes Nodes { get; set; } = new RobotFiniteElementNodesClass();
    }

    public interface IRobotGroupServer
    {
        int FindFirst();
        int FindNext(int number);
        void GetContents(int number, ref string name, ref string objects, ref string type);
    }

    public interface RobotGroupServer : IRobotGroupServer
    {
    }

    [Serializable]
    public partial class RobotGroupServerClass : RobotGroupServer
    {
    }

    public interface IRobotStructureCache
    {
        int EnsureNodeExist(double x, double y, double z);
        void AddBar(int number, int startNode, int endNode, string section, string material, double gamma);
    }

    public interface RobotStructureCache : IRobotStructureCache
    {
    }

    [Serializable]
    public partial class RobotStructureCacheClass : RobotStructureCache
    {
    }

    public interface IRobotStructureMergeData
    {
        RobotStructure Structure { get; }
        void LoadStructure(string path);
    }

    public interface RobotStructureMergeData : IRobotStructureMergeData
    {
    }

    [Serializable]
    public partial class RobotStructureMergeDataClass : RobotStructureMergeData
    {
    }

    public interface IRobotStructureGeoAnalyser
    {
        bool CanExtendBars { get; set; }
        bool CanUseRigidLinks { get; set; }
        double Precision { get; set; }
        void Correct(string objects);
        void StartCollectInfo();
        void StopCollectInfo();
        void SetNodeSize(int node, double size);
    }

    public interface RobotStructureGeoAnalyser : IRobotStructureGeoAnalyser
    {
    }

    [Serializable]
    public partial class RobotStructureGeoAnalyserClass : RobotStructureGeoAnalyser
    {
        public bool CanExtendBars { get; set; }
        public bool CanUseRigidLinks { get; set; }
        public double Precision { get; set; }
        public void Correct(string objects) { }
    }

    public interface IRobotCollection
    {
        int Count { get; }
        object Get(int index);
    }

    public interface RobotCollection : IRobotCollection
    {
    }

    [Serializable]
    public partial class RobotCollectionClass : RobotCollection
    {
    }

    public interface IRobotLabelCollection : IRobotCollection
    {
    }

    public interface RobotLabelCollection : IRobotLabelCollection
    {
    }

    [Serializable]
    public partial class RobotLabelCollectionClass : RobotLabelCollection
    {
    }

    public interface IRobotObjEdgeCollection : IRobotCollection
    {
    }

    public interface RobotObjEdgeCollection : IRobotObjEdgeCollection
    {
    }

    [Serializable]
    public partial class RobotObjEdgeCollectionClass : RobotObjEdgeCollection
    {
    }

    public interface IRobotNamesArray
    {
        int Count { get; }
        string Get(int index);
        void Set(int index, string value);
        void SetSize(int size);
    }

    public interface RobotNamesArray : IRobotNamesArray
    {
    }

    [Serializable]
    public partial class RobotNamesArrayClass : RobotNamesArray
    {
    }

    public interface IRobotValuesArray
    {
        int Count { get; }
        double Get(int index);
        void Set(int index, double value);
        void SetSize(int size);
    }

    public interface RobotValuesArray : IRobotValuesArray
    {
    }

    [Serializable]
    public partial class RobotValuesArrayClass : RobotValuesArray
    {
    }

    public interface IRobotNumbersArray
    {
        int Count { get; }
        int Get(int index);
        void Set(int index, int value);
        void SetSize(int size);
        void AddOne(int value);
        void Clear();
    }

    public interface RobotNumbersArray : IRobotNumbersArray
    {
    }

    [Serializable]
    public partial class RobotNumbersArrayClass : RobotNumbersArray
    {
    }

    public interface IRobotNumbersDictionary
    {
        void Set(int key, int value);
    }

    public interface RobotNumbersDictionary : IRobotNumbersDictionary
    {
    }

    [Serializable]
    public partial class RobotNumbersDictionaryClass : RobotNumbersDictionary
    {
    }

    public interface IRobotPointsArray
    {
        int Count { get; }
        void Get(int index, ref double x, ref double y, ref double z);
        void Set(int index, double x, double y, double z);
        void SetSize(int size);
    }

    public interface RobotPointsArray : IRobotPointsArray
    {
    }

    [Serializable]
    public partial class RobotPointsArrayClass : RobotPointsArray
    {
    }

    public interface IRobotSelectionFactory
    {
        RobotSelection Create(IRobotObjectType type);
        RobotSelection CreateFull(IRobotObjectType type);
        RobotSelection CreatePredefined(IRobotPredefinedSelection kind);
        RobotSelection Get(IRobotObjectType type);
    }

    public interface RobotSelectionFactory : IRobotSelectionFactory
    {
    }

    [Serializable]
    public partial class RobotSelectionFactoryClass : RobotSelectionFactory
    {
    }

    public interface IRobotSelection
    {
        IRobotObjectType Type { get; }
        int Count { get; }
        int Get(int index);
        bool Contains(int number);
        void AddOne(int number);
        void Clear();
        void FromText(string text);
        void Add(IRobotSelection other);
    }

    public interface RobotSelection : IRobotSelection
    {
    }

    [Serializable]
    public partial class RobotSelectionClass : RobotSelection
    {
    }

    public interface IRobotStoreyMngr
    {
        int Count { get; }
        RobotStorey Get(int index);
        RobotStorey Create(string name);
        string FilterStorey { get; set; }
    }

    public interface RobotStoreyMngr : IRobotStoreyMngr
    {
    }

    [Serializable]
    public partial class RobotStoreyMngrClass : RobotStoreyMngr
    {
        public string FilterStorey { get; set; }
    }

    public interface IRobotStorey
    {
        string Name { get; set; }
        string Objects { get; set; }
        double Level { get; set; }
        double Height { get; set; }
    }

    public interface RobotStorey : IRobotStorey
    {
    }

    [Serializable]
    public partial class RobotStoreyClass : RobotStorey
    {
        public string Name { get; set; } = "";
        public string Objects { get; set; } = "";
        public double Level { get; set; }
        public double Height { get; set; }
    }

    public interface IRobotLabelServer
    {
        RobotLabel Create(IRobotLabelType type, string name);
        RobotLabel Get(IRobotLabelType type, string name);
        void Store(IRobotLabel label);
        void StoreWithName(IRobotLabel label, string name);
        bool IsAvailable(IRobotLabelType type, string name);
        RobotNamesArray GetAvailableNames(IRobotLabelType type);
        string GetDefault(IRobotLabelType type);
        void SetDefault(IRobotLabelType type, string name);
    }

    public interface RobotLabelServer : IRobotLabelServer
    {
    }

    [Serializable]
    public partial class RobotLabelServerClass : RobotLabelServer
    {
    }

    public interface IRobotLabel
    {
        IRobotLabelType Type { get; }
        string Name { get; }
        object Data { get; }
    }

    public interface RobotLabel : IRobotLabel
    {
    }

    [Serializable]
    public partial class RobotLabelClass : RobotLabel
    {
    }

    public interface IRobotBarSectionData
    {
        string Name { get; set; }
        string MaterialName { get; set; }
        IRobotBarSectionShapeType ShapeType { get; set; }
        IRobotBarSectionType Type { get; set; }
        bool IsConcrete { get; }
        RobotBarSectionConcreteData Concrete { get; }
        int NonstdCount { get; }
        int AliasCount { get; }
        string GetAlias(int index);
        double GetValue(IRobotBarSectionDataValue value);
        void SetValue(IRobotBarSectionDataValue value, double x);
        RobotBarSectionNonstdData CreateNonstd(double position);
        RobotBarSectionNonstdData GetNonstd(int index);
        int FindNonstd(double position);
        void CalcNonstdGeometry();
        int LoadFromDBase(string name);
    }

    public interface RobotBarSectionData : IRobotBarSectionData
    {
    }

    [Serializable]
    public partial class RobotBarSectionDataClass : RobotBarSectionData
    {
        public string Name { get; set; } = "";
        public string MaterialName { get; set; } = "";
        public IRobotBarSectionShapeType ShapeType { get; set; }
        public IRobotBarSectionType Type { get; set; }
    }

    public interface IRobotBarSectionNonstdData
    {
        double Position { get; set; }
        double GetValue(IRobotBarSectionNonstdDataValue value);
        void SetValue(IRobotBarSectionNonstdDataValue value, double x);
    }

    public interface RobotBarSectionNonstdData : IRobotBarSectionNonstdData
    {
    }

    [Serializable]
    public partial class RobotBarSectionNonstdDataClass : RobotBarSectionNonstdData
    {
        public double Position { get; set; }
    }

    public interface IRobotBarSectionConcreteData
    {
        double GetValue(IRobotBarSectionConcreteDataValue value);
        void SetValue(IRobotBarSectionConcreteDataValue value, double x);
        bool GetTapered(double position);
        void SetTapered(double position);
    }

    public interface RobotBarSectionConcreteData : IRobotBarSectionConcreteData
    {
    }

    [Serializable]
    public partial class RobotBarSectionConcreteDataClass : RobotBarSectionConcreteData
    {
    }

    public interface IRobotMaterialData
    {
        string Name { get; set; }
        string SecondName { get; set; }
        string Nuance { get; set; }
        IRobotMaterialType Type { get; set; }
        double E { get; set; }
        double NU { get; set; }
        double Kirchoff { get; set; }
        double RO { get; set; }
        double LX { get; set; }
        double DumpCoef { get; set; }
        double RE { get; set; }
        double RT { get; set; }
        double CS { get; set; }
        double GMean { get; set; }
        double RE_AxCompr { get; set; }
        double RE_AxTens { get; set; }
        double RE_Bending { get; set; }
        double RE_Shear { get; set; }
        double RE_TrCompr { get; set; }
        double RE_TrTens { get; set; }
        int LoadFromDBase(string name);
        void SaveToDBase();
    }

    public interface RobotMaterialData : IRobotMaterialData
    {
    }

    [Serializable]
    public partial class RobotMaterialDataClass : RobotMaterialData
    {
        public string Name { get; set; } = "";
        public string SecondName { get; set; } = "";
        public string Nuance { get; set; } = "";
        public IRobotMaterialType Type { get; set; }
        public double E { get; set; }
        public double NU { get; set; }
        public double Kirchoff { get; set; }
        public double RO { get; set; }
        public double LX { get; set; }
        public double DumpCoef { get; set; }
        public double RE { get; set; }
        public double RT { get; set; }
        public double CS { get; set; }
        public double GMean { get; set; }
        public double RE_AxCompr { get; set; }
        public double RE_AxTens { get; set; }
        public double RE_Bending { get; set; }
        public double RE_Shear { get; set; }
        public double RE_TrCompr { get; set; }
        public double RE_TrTens { get; set; }
    }

    public interface IRobotNodeSupportData
    {
        double KX { get; set; }
        double KY { get; set; }
        double KZ { get; set; }
        double HX { get; set; }
        double HY { get; set; }
        double HZ { get; set; }
        bool ElasticSurface { get; set; }
        bool ElasticLinear { get; set; }
        bool GlobalCoordSystem { get; set; }
        void SetFixed(IRobotNodeSupportFixingDirection direction, int value);
        int UX { get; set; }
        int UY { get; set; }
        int UZ { get; set; }
        int RX { get; set; }
        int RY { get; set; }
        int RZ { get; set; }
        int IsFixed(IRobotNodeSupportFixingDirection direction);
    }

    public interface RobotNodeSupportData : IRobotNodeSupportData
    {
    }

    [Serializable]
    public partial class RobotNodeSupportDataClass : RobotNodeSupportData
    {
        public double KX { get; set; }
        public double KY { get; set; }
        public double KZ { get; set; }
        public double HX { get; set; }
        public double HY { get; set; }
        public double HZ { get; set; }
        public bool ElasticSurface { get; set; }
        public bool ElasticLinear { get; set; }
        public bool GlobalCoordSystem { get; set; }
        public int UX { get; set; }
        public int UY { get; set; }
        public int UZ { get; set; }
        public int RX { get; set; }
        public int RY { get; set; }
        public int RZ { get; set; }
    }

    public interface IRobotBarReleaseData
    {
        RobotBarEndReleaseData StartNode { get; set; }
        RobotBarEndReleaseData EndNode { get; set; }
    }

    public interface RobotBarReleaseData : IRobotBarReleaseData
    {
    }

    [Serializable]
    public partial class RobotBarReleaseDataClass : RobotBarReleaseData
    {
        public RobotBarEndReleaseData StartNode { get; set; } = new RobotBarEndReleaseDataClass();
        public RobotBarEndReleaseData EndNode { get; set; } = new RobotBarEndReleaseDataClass();
    }

    public interface IRobotBarEndReleaseData
    {
        IRobotBarEndReleaseValue UX { get; set; }
        IRobotBarEndReleaseValue UY { get; set; }
        IRobotBarEndReleaseValue UZ { get; set; }
        IRobotBarEndReleaseValue RX { get; set; }
        IRobotBarEndReleaseValue RY { get; set; }
        IRobotBarEndReleaseValue RZ { get; set; }
    }

    public interface RobotBarEndReleaseData : IRobotBarEndReleaseData
    {
    }

    [Serializable]
    public partial class RobotBarEndReleaseDataClass : RobotBarEndReleaseData
    {
        public IRobotBarEndReleaseValue UX { get; set; }
        public IRobotBarEndReleaseValue UY { get; set; }
        public IRobotBarEndReleaseValue UZ { get; set; }
        public IRobotBarEndReleaseValue RX { get; set; }
        public IRobotBarEndReleaseValue RY { get; set; }
        public IRobotBarEndReleaseValue RZ { get; set; }
    }

    public interface IRobotBarOffsetData
    {
        IRobotGeoCoordinateSystem CoordinateSystem { get; set; }
        IRobotBarOffsetAutoPosition Position { get; set; }
        RobotBarOffsetDisplacement Start { get; set; }
        RobotBarOffsetDisplacement End { get; set; }
    }

    public interface RobotBarOffsetData : IRobotBarOffsetData
    {
    }

    [Serializable]
    public partial class RobotBarOffsetDataClass : RobotBarOffsetData
    {
        public IRobotGeoCoordinateSystem CoordinateSystem { get; set; }
        public IRobotBarOffsetAutoPosition Position { get; set; }
        public RobotBarOffsetDisplacement Start { get; set; } = new RobotBarOffsetDisplacementClass();
        public RobotBarOffsetDisplacement End { get; set; } = new RobotBarOffsetDisplacementClass();
    }

    public interface IRobotBarOffsetDisplacement
    {
        double UX { get; set; }
        double UY { get; set; }
        double UZ { get; set; }
    }

    public interface RobotBarOffsetDisplacement : IRobotBarOffsetDisplacement
    {
    }

    [Serializable]
    public partial class RobotBarOffsetDisplacementClass : RobotBarOffsetDisplacement
    {
        public double UX { get; set; }
        public double UY { get; set; }
        public double UZ { get; set; }
    }

    public interface IRobotBarCableData
    {
        string MaterialName { get; set; }
        double SectionAX { get; set; }
        int AssemblingParam { get; set; }
        double AssemblingParamValue { get; set; }
    }

    public interface RobotBarCableData : IRobotBarCableData
    {
    }

    [Serializable]
    public partial class RobotBarCableDataClass : RobotBarCableData
    {
        public string MaterialName { get; set; } = "";
        public double SectionAX { get; set; }
        public int AssemblingParam { get; set; }
        public double AssemblingParamValue { get; set; }
    }

    public interface IRobotThicknessData
    {
        IRobotThicknessUpliftType Uplift { get; set; }
        double ElasticFoundation { get; set; }
        IRobotThicknessType ThicknessType { get; set; }
        string MaterialName { get; set; }
        object Data { get; }
    }

    public interface RobotThicknessData : IRobotThicknessData
    {
    }

    [Serializable]
    public partial class RobotThicknessDataClass : RobotThicknessData
    {
        public IRobotThicknessUpliftType Uplift { get; set; }
        public double ElasticFoundation { get; set; }
        public IRobotThicknessType ThicknessType { get; set; }
        public string MaterialName { get; set; } = "";
    }

    public interface IRobotThicknessHomoData
    {
        IRobotThicknessHomoType Type { get; set; }
        double ThickConst { get; set; }
    }

    public interface RobotThicknessHomoData : IRobotThicknessHomoData
    {
    }

    [Serializable]
    public partial class RobotThicknessHomoDataClass : RobotThicknessHomoData
    {
        public IRobotThicknessHomoType Type { get; set; }
        public double ThickConst { get; set; }
    }

    public interface IRobotThicknessOrthoData
    {
        double Thick1 { get; set; }
    }

    public interface RobotThicknessOrthoData : IRobotThicknessOrthoData
    {
    }

    [Serializable]
    public partial class RobotThicknessOrthoDataClass : RobotThicknessOrthoData
    {
        public double Thick1 { get; set; }
    }

    public interface IRobotPanelCalcModelData
    {
        IRobotPanelCalcModelDiaphragm Diaphragm { get; set; }
        IRobotPanelCalcModelFinElemType FinElemType { get; set; }
        IRobotPanelCalcModelLoadTransfer LoadTransfer { get; set; }
    }

    public interface RobotPanelCalcModelData : IRobotPanelCalcModelData
    {
    }

    [Serializable]
    public partial class RobotPanelCalcModelDataClass : RobotPanelCalcModelData
    {
        public IRobotPanelCalcModelDiaphragm Diaphragm { get; set; }
        public IRobotPanelCalcModelFinElemType FinElemType { get; set; }
        public IRobotPanelCalcModelLoadTransfer LoadTransfer { get; set; }
    }

    public interface IRobotLabelData
    {
    }

    public interface RobotLabelData : IRobotLabelData
    {
    }

    [Serializable]
    public partial class RobotLabelDataClass : RobotLabelData
    {
    }

    public interface IRobotCaseServer
    {
        int FreeNumber { get; }
        RobotSimpleCase CreateSimple(int number, string name, IRobotCaseNature nature, IRobotCaseAnalizeType analizeType);
        RobotCaseCombination CreateCombination(int number, string name, IRobotCombinationType combinationType, IRobotCaseNature nature, IRobotCaseAnalizeType analizeType);
        object Get(int number);
    }

    public interface RobotCaseServer : IRobotCaseServer
    {
    }

    [Serializable]
    public partial class RobotCaseServerClass : RobotCaseServer
    {
    }

    public interface IRobotCase
    {
        int Number { get; }
        string Name { get; }
        int UniqueId { get; }
    }

    public interface RobotCase : IRobotCase
    {
    }

    [Serializable]
    public partial class RobotCaseClass : RobotCase
    {
    }

    public interface IRobotSimpleCase : IRobotCase
    {
        RobotLoadRecordMngr Records { get; }
    }

    public interface RobotSimpleCase : IRobotSimpleCase
    {
    }

    [Serializable]
    public partial class RobotSimpleCaseClass : RobotCaseClass, RobotSimpleCase
    {
    }

    public interface IRobotCaseCombination : IRobotCase
    {
        IRobotCombinationType CombinationType { get; }
        RobotCaseFactorMngr CaseFactors { get; }
    }

    public interface RobotCaseCombination : IRobotCaseCombination
    {
    }

    [Serializable]
    public partial class RobotCaseCombinationClass : RobotCaseClass, RobotCaseCombination
    {
    }

    public interface IRobotCaseFactorMngr
    {
        void New(int caseNumber, double factor);
    }

    public interface RobotCaseFactorMngr : IRobotCaseFactorMngr
    {
    }

    [Serializable]
    public partial class RobotCaseFactorMngrClass : RobotCaseFactorMngr
    {
    }

    public interface IRobotLoadRecordMngr
    {
        int New(IRobotLoadRecordType type);
        object Get(int index);
        int Count { get; }
    }

    public interface RobotLoadRecordMngr : IRobotLoadRecordMngr
    {
    }

    [Serializable]
    public partial class RobotLoadRecordMngrClass : RobotLoadRecordMngr
    {
    }

    public interface IRobotLoadRecord
    {
        IRobotLoadRecordType Type { get; }
        int UniqueId { get; }
        RobotSelection Objects { get; }
        double GetValue(int index);
        void SetValue(int index, double value);
    }

    public interface RobotLoadRecord : IRobotLoadRecord
    {
    }

    [Serializable]
    public partial class RobotLoadRecordClass : RobotLoadRecord
    {
    }

    public interface IRobotLoadRecordLinear3D : IRobotLoadRecord
    {
        void SetPoint(int index, double x, double y, double z);
    }

    public interface RobotLoadRecordLinear3D : IRobotLoadRecordLinear3D
    {
    }

    [Serializable]
    public partial class RobotLoadRecordLinear3DClass : RobotLoadRecordClass, RobotLoadRecordLinear3D
    {
    }

    public interface IRobotLoadRecordInContour : IRobotLoadRecord
    {
        void SetPoint(int index, double x, double y, double z);
        void SetContourPoint(int index, double x, double y, double z);
        void GetContourPoint(int index, out double x, out double y, out double z);
        void SetVector(double x, double y, double z);
        void SetGeoLimits(IRobotGeoLayer layer);
    }

    public interface RobotLoadRecordInContour : IRobotLoadRecordInContour
    {
    }

    [Serializable]
    public partial class RobotLoadRecordInContourClass : RobotLoadRecordClass, RobotLoadRecordInContour
    {
    }

    public interface IRobotResultServer
    {
        RobotUniversalResultAccess Any { get; }
        int Available { get; }
        RobotBarResultServer Bars { get; }
    }

    public interface RobotResultServer : IRobotResultServer
    {
    }

    [Serializable]
    public partial class RobotResultServerClass : RobotResultServer
    {
    }

    public interface IRobotBarResultServer
    {
        RobotBarForceServer Forces { get; }
    }

    public interface RobotBarResultServer : IRobotBarResultServer
    {
    }

    [Serializable]
    public partial class RobotBarResultServerClass : RobotBarResultServer
    {
    }

    public interface IRobotUniversalResultAccess
    {
        int Available { get; }
        int ResultId { get; set; }
        int Node { get; set; }
        int Bar { get; set; }
        int Panel { get; set; }
        int CalcPoint { get; set; }
        int Case { get; set; }
        double ResultValue { get; }
        void Reset();
    }

    public interface RobotUniversalResultAccess : IRobotUniversalResultAccess
    {
    }

    [Serializable]
    public partial class RobotUniversalResultAccessClass : RobotUniversalResultAccess
    {
        public int ResultId { get; set; }
        public int Node { get; set; }
        public int Bar { get; set; }
        public int Panel { get; set; }
        public int CalcPoint { get; set; }
        public int Case { get; set; }
    }

    public interface IRobotBarForceData
    {
        double FX { get; set; }
        double FY { get; set; }
        double FZ { get; set; }
        double MX { get; set; }
        double MY { get; set; }
        double MZ { get; set; }
    }

    public interface RobotBarForceData : IRobotBarForceData
    {
    }

    [Serializable]
    public partial class RobotBarForceDataClass : RobotBarForceData
    {
        public double FX { get; set; }
        public double FY { get; set; }
        public double FZ { get; set; }
        public double MX { get; set; }
        public double MY { get; set; }
        public double MZ { get; set; }
    }

    public interface IRobotProjectPreferences
    {
        RobotUnitServer Units { get; }
        RobotMaterialDatabase Materials { get; }
        RobotSectionDatabaseList SectionsActive { get; }
        RobotSectionDatabaseList SectionsFound { get; }
        RobotMeshParams MeshParams { get; }
        int MeshAutoAdjust { get; set; }
        string GetActiveCode(IRobotCodeType type);
        int GetActiveCodeNumber(IRobotCodeType type);
        void SetActiveCode(IRobotCodeType type, string code);
        string GetCurrentDatabase(IRobotDatabaseType type);
        void SetCurrentDatabase(IRobotDatabaseType type, string name);
        void SetActiveCodeNumber(IRobotCodeType type, int number);
    }

    public interface RobotProjectPreferences : IRobotProjectPreferences
    {
    }

    [Serializable]
    public partial class RobotProjectPreferencesClass : RobotProjectPreferences
    {
        public int MeshAutoAdjust { get; set; }
    }

    public interface IRobotUnitServer
    {
        bool UseMetricAsDefault { get; set; }
        RobotUnitData Get(IRobotUnitType type);
        void Set(IRobotUnitType type, IRobotUnitData data);
        double GetCoeff(IRobotUnitType type);
        void Refresh();
    }

    public interface RobotUnitServer : IRobotUnitServer
    {
    }

    [Serializable]
    public partial class RobotUnitServerClass : RobotUnitServer
    {
        public bool UseMetricAsDefault { get; set; }
    }

    public interface IRobotUnitData
    {
        string Name { get; set; }
        int Precision { get; set; }
        bool E { get; set; }
        IRobotUnitType Type { get; set; }
    }

    public interface RobotUnitData : IRobotUnitData
    {
    }

    [Serializable]
    public partial class RobotUnitDataClass : RobotUnitData
    {
        public string Name { get; set; } = "";
        public int Precision { get; set; }
        public bool E { get; set; }
        public IRobotUnitType Type { get; set; }
    }

    public interface IRobotUnitComplexData
    {
        string Name { get; set; }
        string Name2 { get; set; }
    }

    public interface RobotUnitComplexData : IRobotUnitComplexData
    {
    }

    [Serializable]
    public partial class RobotUnitComplexDataClass : RobotUnitComplexData
    {
        public string Name { get; set; } = "";
        public string Name2 { get; set; } = "";
    }

    public interface IRobotMaterialDatabase
    {
        string Name { get; }
        RobotNamesArray Get(IRobotMaterialType type);
        string GetDefault(IRobotMaterialType type);
        void SetDefault(IRobotMaterialType type, string name);
    }

    public interface RobotMaterialDatabase : IRobotMaterialDatabase
    {
    }

    [Serializable]
    public partial class RobotMaterialDatabaseClass : RobotMaterialDatabase
    {
    }

    public interface IRobotSectionDatabaseList
    {
        int Count { get; }
        int Add(string name);
        void ChangeIndex(int from, int to);
        int Find(string name);
        string Get(int index);
        RobotSectionDatabase GetDatabase(int index);
        void Remove(int index);
    }

    public interface RobotSectionDatabaseList : IRobotSectionDatabaseList
    {
    }

    [Serializable]
    public partial class RobotSectionDatabaseListClass : RobotSectionDatabaseList
    {
    }

    public interface IRobotSectionDatabase
    {
        string Name { get; }
        string Description { get; }
        string FullName { get; }
    }

    public interface RobotSectionDatabase : IRobotSectionDatabase
    {
    }

    [Serializable]
    public partial class RobotSectionDatabaseClass : RobotSectionDatabase
    {
    }

    public interface IRobotMeshParams
    {
        int Flag { get; set; }
        int MeshType { get; set; }
        RobotSurfaceMeshParams SurfaceParams { get; }
    }

    public interface RobotMeshParams : IRobotMeshParams
    {
    }

    [Serializable]
    public partial class RobotMeshParamsClass : RobotMeshParams
    {
        public int Flag { get; set; }
        public int MeshType { get; set; }
    }

    public interface IRobotCalcEngine
    {
        int AutoFreezeResults { get; set; }
        int AutoGenerateModel { get; set; }
        int UseStatusWindow { get; set; }
        RobotAnalysisParams AnalysisParams { get; }
        RobotGenerationParams GenerationParams { get; }
        int Calculate();
        int GenerateModel();
    }

    public interface RobotCalcEngine : IRobotCalcEngine
    {
    }

    [Serializable]
    public partial class RobotCalcEngineClass : RobotCalcEngine
    {
        public int AutoFreezeResults { get; set; }
        public int AutoGenerateModel { get; set; }
        public int UseStatusWindow { get; set; }
    }

    public interface IRobotViewMngr
    {
        RobotView GetView(int number);
    }

    public interface RobotViewMngr : IRobotViewMngr
    {
    }

    [Serializable]
    public partial class RobotViewMngrClass : RobotViewMngr
    {
    }

    public interface IRobotView
    {
        IRobotViewProjection Projection { get; set; }
        int Visible { get; set; }
        void Redraw(int flags);
        RobotViewDisplayParams ParamsDisplay { get; }
    }

    public interface RobotView : IRobotView
    {
    }

    [Serializable]
    public partial class RobotViewClass : RobotView
    {
        public IRobotViewProjection Projection { get; set; }
        public int Visible { get; set; }
        /// <summary>
        /// Redraw does nothing in this stub and ignores its flags. In the program, this call
        /// redraws the view.
        /// </summary>
        public void Redraw(int flags) { }
    }

    public interface IRobotBackgroundMngr
    {
        RobotBackground Create(string path, bool visible);
        RobotBackground Get(int number);
        int[] GetAllNumbers();
        void Remove(int number);
    }

    public interface RobotBackgroundMngr : IRobotBackgroundMngr
    {
    }

    [Serializable]
    public partial class RobotBackgroundMngrClass : RobotBackgroundMngr
    {
    }

    public interface IRobotBackground
    {
        void Save();
        RobotBackgroundInsertParams InsertParams { get; }
        RobotBackgroundVisibilityRange VisibilityRange { get; }
        string Name { get; }
    }

    public interface RobotBackground : IRobotBackground
    {
    }

    [Serializable]
    public partial class RobotBackgroundClass : RobotBackground
    {
        public void Save() { }
    }

    public interface IRobotPrintEngine
    {
        RobotPageSetup PageSetup { get; }
    }

    public interface RobotPrintEngine : IRobotPrintEngine
    {
    }

    [Serializable]
    public partial class RobotPrintEngineClass : RobotPrintEngine
    {
    }

    public interface IRobotVariableMngr
    {
        string GetValue(string name);
        void SetValue(string name, string value);
    }

    public interface RobotVariableMngr : IRobotVariableMngr
    {
    }

    [Serializable]
    public partial class RobotVariableMngrClass : RobotVariableMngr
    {
    }

    public interface IRobotStructuralAxisGridMngr
    {
        RobotStructuralAxisGridCartesian Create(IRobotStructuralAxisGridType type, string name);
        int FindByName(string name);
        void Delete(int index);
        int Count { get; }
        IRobotStructuralAxisGrid Get(int index);
    }

    public interface RobotStructuralAxisGridMngr : IRobotStructuralAxisGridMngr
    {
    }

    [Serializable]
    public partial class RobotStructuralAxisGridMngrClass : RobotStructuralAxisGridMngr
    {
    }

    public interface IRobotStructuralAxisGrid
    {
        IRobotStructuralAxisGridType Type { get; }
    }

    public interface RobotStructuralAxisGrid : IRobotStructuralAxisGrid
    {
    }

    [Serializable]
    public partial class RobotStructuralAxisGridClass : RobotStructuralAxisGrid
    {
        public IRobotStructuralAxisGridType Type { get; set; }
    }

    public interface IRobotStructuralAxisGridCartesian : IRobotStructuralAxisGrid
    {
        string Name { get; set; }
        double RotationAngle { get; set; }
        IRobotGeoCoordinateAxis RotationAxis { get; set; }
        RobotStructuralAxisSequenceList X { get; set; }
        RobotStructuralAxisSequenceList Y { get; set; }
        RobotStructuralAxisSequenceList Z { get; set; }
        void Save();
    }

    public interface RobotStructuralAxisGridCartesian : IRobotStructuralAxisGridCartesian
    {
    }

    [Serializable]
    public partial class RobotStructuralAxisGridCartesianClass : RobotStructuralAxisGridClass, RobotStructuralAxisGridCartesian
    {
        public string Name { get; set; } = "";
        public double RotationAngle { get; set; }
        public IRobotGeoCoordinateAxis RotationAxis { get; set; }
        public RobotStructuralAxisSequenceList X { get; set; } = new RobotStructuralAxisSequenceListClass();
        public RobotStructuralAxisSequenceList Y { get; set; } = new RobotStructuralAxisSequenceListClass();
        public RobotStructuralAxisSequenceList Z { get; set; } = new RobotStructuralAxisSequenceListClass();
    }

    public interface IRobotStructuralAxisSequenceList
    {
        double StartPosition { get; set; }
        int AxisCount { get; }
        void AddSequence(double spacing, int count);
        void Clear();
        void GetAxis(int index, ref string label, ref double position, ref bool visible);
        void SetAxisLabel(int index, string label);
    }

    public interface RobotStructuralAxisSequenceList : IRobotStructuralAxisSequenceList
    {
    }

    [Serializable]
    public partial class RobotStructuralAxisSequenceListClass : RobotStructuralAxisSequenceList
    {
        public double StartPosition { get; set; }
    }

    public interface IRobotGeoPoint3D
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
        void Set(double x, double y, double z);
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("5144EE7F-9FF8-6533-5219-8C7B83EFB91E"), System.Runtime.InteropServices.CoClass(typeof(RobotGeoPoint3DClass))]
    public interface RobotGeoPoint3D : IRobotGeoPoint3D
    {
    }

    [Serializable]
    public partial class RobotGeoPoint3DClass : RobotGeoPoint3D
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    public interface IRobotGeoSegment
    {
        RobotGeoPoint3D P1 { get; set; }
    }

    public interface RobotGeoSegment : IRobotGeoSegment
    {
    }

    [Serializable]
    public partial class RobotGeoSegmentClass : RobotGeoSegment
    {
        public RobotGeoPoint3D P1 { get; set; } = new RobotGeoPoint3DClass();
    }

    public interface IRobotGeoSegmentLine : IRobotGeoSegment
    {
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("2A768B44-AB74-5129-0EC3-46A048C947F3"), System.Runtime.InteropServices.CoClass(typeof(RobotGeoSegmentLineClass))]
    public interface RobotGeoSegmentLine : IRobotGeoSegmentLine
    {
    }

    [Serializable]
    public partial class RobotGeoSegmentLineClass : RobotGeoSegmentClass, RobotGeoSegmentLine
    {
    }

    public interface IRobotGeoSegmentArc : IRobotGeoSegment
    {
        RobotGeoPoint3D P2 { get; set; }
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("030D49B0-447C-AAF1-B3A8-84E165467AA7"), System.Runtime.InteropServices.CoClass(typeof(RobotGeoSegmentArcClass))]
    public interface RobotGeoSegmentArc : IRobotGeoSegmentArc
    {
    }

    [Serializable]
    public partial class RobotGeoSegmentArcClass : RobotGeoSegmentClass, RobotGeoSegmentArc
    {
        public RobotGeoPoint3D P2 { get; set; } = new RobotGeoPoint3DClass();
    }

    public interface IRobotGeoContour
    {
        RobotGeoSegmentCollection Segments { get; }
        void Add(IRobotGeoSegment segment);
        void Clear();
        void Initialize();
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("1EE90706-3D1F-E362-0111-2330DC9092EC"), System.Runtime.InteropServices.CoClass(typeof(RobotGeoContourClass))]
    public interface RobotGeoContour : IRobotGeoContour
    {
    }

    [Serializable]
    public partial class RobotGeoContourClass : RobotGeoContour
    {
    }

    public interface IRobotGeoPolyline : IRobotGeoContour
    {
    }

    public interface RobotGeoPolyline : IRobotGeoPolyline
    {
    }

    [Serializable]
    public partial class RobotGeoPolylineClass : RobotGeoContourClass, RobotGeoPolyline
    {
    }

    public interface IRobotGeoSegmentCollection : IRobotCollection
    {
    }

    public interface RobotGeoSegmentCollection : IRobotGeoSegmentCollection
    {
    }

    [Serializable]
    public partial class RobotGeoSegmentCollectionClass : RobotGeoSegmentCollection
    {
    }

    public interface IRobotGeoLayer
    {
        RobotGeoPoint3D P1 { get; set; }
        RobotGeoPoint3D P2 { get; set; }
        RobotGeoPoint3D P3 { get; set; }
        RobotGeoPoint3D PDir { get; set; }
        bool IsThickDefined { get; set; }
        double Thickness { get; set; }
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("82159A3F-A318-7EC7-1CB4-30D9D8FB3CC1"), System.Runtime.InteropServices.CoClass(typeof(RobotGeoLayerClass))]
    public interface RobotGeoLayer : IRobotGeoLayer
    {
    }

    [Serializable]
    public partial class RobotGeoLayerClass : RobotGeoLayer
    {
        public RobotGeoPoint3D P1 { get; set; } = new RobotGeoPoint3DClass();
        public RobotGeoPoint3D P2 { get; set; } = new RobotGeoPoint3DClass();
        public RobotGeoPoint3D P3 { get; set; } = new RobotGeoPoint3DClass();
        public RobotGeoPoint3D PDir { get; set; } = new RobotGeoPoint3DClass();
        public bool IsThickDefined { get; set; }
        public double Thickness { get; set; }
    }

    public interface IRobotParamServer
    {
        RobotParamSchemaMngr Schemas { get; }
    }

    public interface RobotParamServer : IRobotParamServer
    {
    }

    [Serializable]
    public partial class RobotParamServerClass : RobotParamServer
    {
    }

    public interface IRobotParamSchemaMngr
    {
        int SchemaCount { get; }
        RobotParamSchema Create(string name);
        bool Exist(string name);
        RobotParamSchema Get(int index);
        RobotParamSchema GetByName(string name);
    }

    public interface RobotParamSchemaMngr : IRobotParamSchemaMngr
    {
    }

    [Serializable]
    public partial class RobotParamSchemaMngrClass : RobotParamSchemaMngr
    {
    }

    public interface IRobotParamSchema
    {
        RobotParamSchemaDef Def { get; }
        bool GetParam(int number, string name, out string value);
        void SetParam(int number, string name, string value);
    }

    public interface RobotParamSchema : IRobotParamSchema
    {
    }

    [Serializable]
    public partial class RobotParamSchemaClass : RobotParamSchema
    {
    }

    public interface IRobotParamSchemaDef
    {
        string Name { get; set; }
        int ParamCount { get; }
        void AddParam(IRobotParamDef param);
        RobotParamDef GetParam(int index);
    }

    public interface RobotParamSchemaDef : IRobotParamSchemaDef
    {
    }

    [Serializable]
    public partial class RobotParamSchemaDefClass : RobotParamSchemaDef
    {
        public string Name { get; set; } = "";
    }

    public interface IRobotParamDef
    {
        string Name { get; set; }
        IRobotParamValueType ValueType { get; set; }
        bool GuiVisible { get; set; }
        bool GuiReadOnly { get; set; }
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("EC5A136A-DAEB-E3B7-783E-4165E4D1C258"), System.Runtime.InteropServices.CoClass(typeof(RobotParamDefClass))]
    public interface RobotParamDef : IRobotParamDef
    {
    }

    [Serializable]
    public partial class RobotParamDefClass : RobotParamDef
    {
        public string Name { get; set; } = "";
        public IRobotParamValueType ValueType { get; set; }
        public bool GuiVisible { get; set; }
        public bool GuiReadOnly { get; set; }
    }

    public interface IRobotProjectComponentMngr
    {
        string StdLevelName { get; }
        int LevelCount { get; }
        string GetLevelName(int index);
        RobotProjectComponent Create(IRobotProjectComponentType type, string name, string levelName);
        IRobotCollection Get(IRobotProjectComponentType type, string levelName);
    }

    public interface RobotProjectComponentMngr : IRobotProjectComponentMngr
    {
    }

    [Serializable]
    public partial class RobotProjectComponentMngrClass : RobotProjectComponentMngr
    {
    }

    public interface IRobotProjectComponent
    {
        string Name { get; }
        IRobotProjectComponentType Type { get; }
        object Data { get; }
    }

    public interface RobotProjectComponent : IRobotProjectComponent
    {
    }

    [Serializable]
    public partial class RobotProjectComponentClass : RobotProjectComponent
    {
    }

    public interface IRobotBackgroundInsertParams
    {
        RobotGeoPoint3D ReferencePoint { get; set; }
        RobotGeoPoint3D InsertionPoint { get; set; }
        string Units { get; set; }
        double PositionOnNormalAxis { get; set; }
    }

    public interface RobotBackgroundInsertParams : IRobotBackgroundInsertParams
    {
    }

    [Serializable]
    public partial class RobotBackgroundInsertParamsClass : RobotBackgroundInsertParams
    {
        public RobotGeoPoint3D ReferencePoint { get; set; } = new RobotGeoPoint3DClass();
        public RobotGeoPoint3D InsertionPoint { get; set; } = new RobotGeoPoint3DClass();
        public string Units { get; set; } = "";
        public double PositionOnNormalAxis { get; set; }
    }

    public interface IRobotBackgroundVisibilityRange
    {
        IRobotBackgroundVisibilityRangeType Type { get; set; }
    }

    public interface RobotBackgroundVisibilityRange : IRobotBackgroundVisibilityRange
    {
    }

    [Serializable]
    public partial class RobotBackgroundVisibilityRangeClass : RobotBackgroundVisibilityRange
    {
        public IRobotBackgroundVisibilityRangeType Type { get; set; }
    }

    public interface IRobotBarForceServer
    {
        RobotBarForceData Value(int bar, int caseNumber, double position);
    }

    public interface RobotBarForceServer : IRobotBarForceServer
    {
    }

    [Serializable]
    public partial class RobotBarForceServerClass : RobotBarForceServer
    {
    }

    public interface IRobotAnalysisParams
    {
        int AutoBarMerging { get; set; }
        int AutoVerification { get; set; }
        int DSCAlgorithm { get; set; }
        int EquationSolvingMethod { get; set; }
        double FictitiousRigidityCoeff { get; set; }
        int IgnoreWarnings { get; set; }
        int ModalParticipationCoeff { get; set; }
        RobotIterativeParams IterativeParams { get; set; }
        RobotSparseMParams SparseMParams { get; set; }
    }

    public interface RobotAnalysisParams : IRobotAnalysisParams
    {
    }

    [Serializable]
    public partial class RobotAnalysisParamsClass : RobotAnalysisParams
    {
        public int AutoBarMerging { get; set; }
        public int AutoVerification { get; set; }
        public int DSCAlgorithm { get; set; }
        public int EquationSolvingMethod { get; set; }
        public double FictitiousRigidityCoeff { get; set; }
        public int IgnoreWarnings { get; set; }
        public int ModalParticipationCoeff { get; set; }
        public RobotIterativeParams IterativeParams { get; set; } = new RobotIterativeParamsClass();
        public RobotSparseMParams SparseMParams { get; set; } = new RobotSparseMParamsClass();
    }

    public interface IRobotIterativeParams
    {
        int AggregationLevelsCount { get; set; }
        int AnalyseDiagonale { get; set; }
        int CalcKMatrix { get; set; }
        int InternalIterationsCount { get; set; }
        int MemoryUsage { get; set; }
        int Method { get; set; }
        int Multilevel { get; set; }
        int PrediconditionerType { get; set; }
        double Tolerance { get; set; }
    }

    public interface RobotIterativeParams : IRobotIterativeParams
    {
    }

    [Serializable]
    public partial class RobotIterativeParamsClass : RobotIterativeParams
    {
        public int AggregationLevelsCount { get; set; }
        public int AnalyseDiagonale { get; set; }
        public int CalcKMatrix { get; set; }
        public int InternalIterationsCount { get; set; }
        public int MemoryUsage { get; set; }
        public int Method { get; set; }
        public int Multilevel { get; set; }
        public int PrediconditionerType { get; set; }
        public double Tolerance { get; set; }
    }

    public interface IRobotSparseMParams
    {
        int Method { get; set; }
    }

    public interface RobotSparseMParams : IRobotSparseMParams
    {
    }

    [Serializable]
    public partial class RobotSparseMParamsClass : RobotSparseMParams
    {
        public int Method { get; set; }
    }

    public interface IRobotGenerationParams
    {
        int AssemblingCase { get; set; }
        int GenerateNodes_BarsAndFiniteElems { get; set; }
        int GenerateNodes_DiagonalBars { get; set; }
        int GenerateNodes_VertHorizBars { get; set; }
        double MaxElementLength { get; set; }
        string NeglectedBars { get; set; }
        string NeglectedGeoObjects { get; set; }
        int ToleranceAutomatic { get; set; }
        double ToleranceValue { get; set; }
    }

    public interface RobotGenerationParams : IRobotGenerationParams
    {
    }

    [Serializable]
    public partial class RobotGenerationParamsClass : RobotGenerationParams
    {
        public int AssemblingCase { get; set; }
        public int GenerateNodes_BarsAndFiniteElems { get; set; }
        public int GenerateNodes_DiagonalBars { get; set; }
        public int GenerateNodes_VertHorizBars { get; set; }
        public double MaxElementLength { get; set; }
        public string NeglectedBars { get; set; } = "";
        public string NeglectedGeoObjects { get; set; } = "";
        public int ToleranceAutomatic { get; set; }
        public double ToleranceValue { get; set; }
    }

    public interface IRobotSurfaceMeshParams
    {
        RobotMeshCoonsParams Coons { get; set; }
        RobotMeshDelaunayParams Delaunay { get; set; }
        RobotMeshFiniteElemsParams FiniteElems { get; set; }
        RobotMeshGenerationParams Generation { get; set; }
        RobotMeshMethodParams Method { get; set; }
    }

    public interface RobotSurfaceMeshParams : IRobotSurfaceMeshParams
    {
    }

    [Serializable]
    public partial class RobotSurfaceMeshParamsClass : RobotSurfaceMeshParams
    {
        public RobotMeshCoonsParams Coons { get; set; } = new RobotMeshCoonsParamsClass();
        public RobotMeshDelaunayParams Delaunay { get; set; } = new RobotMeshDelaunayParamsClass();
        public RobotMeshFiniteElemsParams FiniteElems { get; set; } = new RobotMeshFiniteElemsParamsClass();
        public RobotMeshGenerationParams Generation { get; set; } = new RobotMeshGenerationParamsClass();
        public RobotMeshMethodParams Method { get; set; } = new RobotMeshMethodParamsClass();
    }

    public interface IRobotMeshCoonsParams
    {
        int ForcingRatio { get; set; }
        int PanelDivisionType { get; set; }
    }

    public interface RobotMeshCoonsParams : IRobotMeshCoonsParams
    {
    }

    [Serializable]
    public partial class RobotMeshCoonsParamsClass : RobotMeshCoonsParams
    {
        public int ForcingRatio { get; set; }
        public int PanelDivisionType { get; set; }
    }

    public interface IRobotMeshDelaunayParams
    {
        int EmittersDefault { get; set; }
        int EmittersSmoothing { get; set; }
        int EmittersUser { get; set; }
        double H0 { get; set; }
        double H_max { get; set; }
        double Q { get; set; }
        int Type { get; set; }
    }

    public interface RobotMeshDelaunayParams : IRobotMeshDelaunayParams
    {
    }

    [Serializable]
    public partial class RobotMeshDelaunayParamsClass : RobotMeshDelaunayParams
    {
        public int EmittersDefault { get; set; }
        public int EmittersSmoothing { get; set; }
        public int EmittersUser { get; set; }
        public double H0 { get; set; }
        public double H_max { get; set; }
        public double Q { get; set; }
        public int Type { get; set; }
    }

    public interface IRobotMeshFiniteElemsParams
    {
        double ConversionCoeff { get; set; }
        int ForcingRatio { get; set; }
        int Type { get; set; }
    }

    public interface RobotMeshFiniteElemsParams : IRobotMeshFiniteElemsParams
    {
    }

    [Serializable]
    public partial class RobotMeshFiniteElemsParamsClass : RobotMeshFiniteElemsParams
    {
        public double ConversionCoeff { get; set; }
        public int ForcingRatio { get; set; }
        public int Type { get; set; }
    }

    public interface IRobotMeshGenerationParams
    {
        int Division1 { get; set; }
        int Division2 { get; set; }
        double ElementSize { get; set; }
        int Type { get; set; }
    }

    public interface RobotMeshGenerationParams : IRobotMeshGenerationParams
    {
    }

    [Serializable]
    public partial class RobotMeshGenerationParamsClass : RobotMeshGenerationParams
    {
        public int Division1 { get; set; }
        public int Division2 { get; set; }
        public double ElementSize { get; set; }
        public int Type { get; set; }
    }

    public interface IRobotMeshMethodParams
    {
        int ForcingRatio { get; set; }
        int ImplementDegree { get; set; }
        int Method { get; set; }
    }

    public interface RobotMeshMethodParams : IRobotMeshMethodParams
    {
    }

    [Serializable]
    public partial class RobotMeshMethodParamsClass : RobotMeshMethodParams
    {
        public int ForcingRatio { get; set; }
        public int ImplementDegree { get; set; }
        public int Method { get; set; }
    }

    public interface IRobotObjMesh
    {
        RobotMeshParams Params { get; set; }
    }

    public interface RobotObjMesh : IRobotObjMesh
    {
    }

    [Serializable]
    public partial class RobotObjMeshClass : RobotObjMesh
    {
        public RobotMeshParams Params { get; set; } = new RobotMeshParamsClass();
    }

    public interface IRobotPageSetup
    {
        RobotVariableMngr Variables { get; set; }
    }

    public interface RobotPageSetup : IRobotPageSetup
    {
    }

    [Serializable]
    public partial class RobotPageSetupClass : RobotPageSetup
    {
        public RobotVariableMngr Variables { get; set; } = new RobotVariableMngrClass();
    }

    public interface IRobotViewDisplayParams
    {
        bool IsOn(IRobotViewDisplayAttributes attribute);
        void Set(IRobotViewDisplayAttributes attribute, bool on);
    }

    public interface RobotViewDisplayParams : IRobotViewDisplayParams
    {
    }

    [Serializable]
    public partial class RobotViewDisplayParamsClass : RobotViewDisplayParams
    {
    }

    public interface IRobotFiniteElementNodes
    {
        IRobotNumbersArray GetAll { get; }
    }

    public interface RobotFiniteElementNodes : IRobotFiniteElementNodes
    {
    }

    [Serializable]
    public partial class RobotFiniteElementNodesClass : RobotFiniteElementNodes
    {
    }

}
