// Enumerations of the REX engine (Autodesk.REX.Common). The parts spell their members differently;
// every spelling that a caller uses is here, with equal values where they name the same host or mode.

namespace Autodesk.REX.Common
{
	/// <summary>Host program a module runs in (its Product.Type) and, for unit conversion, the side a value comes from.</summary>
	public enum REXInterfaceType
	{
		None = 0,
		Unknown = None,
		REX_UNKNOW_INT = None,
		ProductNone = None,
		REXInterfaceNone = None,
		REX_IFACE_NONE = None,
		Other = None,
		Revit = 1,
		RevitInterface = Revit,
		REX_IF_REVIT = Revit,
		REX_INTERFACE_REVIT = Revit, // 016's start in the BIM host
		RIT_REVIT = Revit,
		REVIT = Revit,
		ritRevit = Revit,
		eREX_RevitStructure = Revit,
		Revit2011Addin = Revit,
		Revit2010Addin = Revit,
		REX_INTERFACE_STRUCTURE = Revit,
		Structure = Revit,
		Robot = 2,
		RobotOM = Robot,
		REX_INTERFACE_ROBOT = Robot,
		RIT_ROBOT = Robot,
		REX_IF_ROBOT = Robot,
		REX_IFACE_ROBOT = Robot,
		eREX_RobotStructuralAnalysis = Robot,
		RobotStructural = Robot,
		cREX_Robot_Interface = Robot,
		REXRobot_SteelConnections = Robot,
		RASS = Robot,
		SOLRADEX = 3,
		REX_IF_SOLRADEX = SOLRADEX,
		RCADInterface = SOLRADEX,
		RCAD = SOLRADEX,
		RIT_MAXIFLOOR = SOLRADEX,
		StructuralDetailing = SOLRADEX,
		AutoCAD = 4,
		AutocadLT = AutoCAD,
		INTERFACE_AAD = AutoCAD,
		Inventor = 5,
		REX = 8,
		REX_ProdMain = REX,
		Extension = REX,
		REXInterfaceExtension = REX,
		cREX_Interface = REX,
		WindowedRex = REX,
		REX_ProdAny = 9,
		IFC_BRIDGEDESIGN = 10,
		TDASBridge = IFC_BRIDGEDESIGN,
		AdvanceSteel = 11,
		WPF = 20, // the analysis program's joint as 003 and 024 write it: base units (angles in degrees)
		rmUI = WPF,
		REXInterface_Click = GT1, // 004 writes the joint as its reads take it: its own product in the analysis program
		INTRF_USER = WPF, // the joint's value arrays (bolt catalogue, spacings) that the modules convert
		i_install = Revit, // 024's connection factory: the BIM host's lengths
		Document = WPF,
		REX_INTERFACE_SI = Revit, // 010's detailing-host handler: its data take the SI (metric) defaults they have for the BIM host
		Output = Revit, // 003's base-plate factory: the BIM host's section sizes
		API = Revit, // 003's start in the BIM host (DirectRevitAccess)
		META = 22,
		STEEL = 23,
		GT1 = 24,
		Common = 25,
		REXFamilyEditor = 26,
		idMSC = 27,
		idDOTNET = 28,
		REXInterfaceTypeVBA = 29,
		RobotAutomTool = 30,
		REX_IT_autocad = RobotAutomTool, // 007's start: the analysis program's joint tool
		REX_INTERFACE_ETABS = 31,
		COLUMN = Revit, // 010 in the analysis program: the column's defaults and its steels, as in the BIM host
		BASIC = 33,
		GENERATOR = 34,
		REX_GS = 35,
		CONNECTION_NOSD = 36,
		REX_SA = 37,
		INTERFACE_PDS = 38,
		DSTEELCONNCOLUMN = Robot, // 012 reads and saves the joint of the analysis program under this name
		DSTEELCONN = 40,
		REXDrawing = 41,
		STATIC = 42,
		COR = 43,
		Ribbon = 44,
		REX_INTERFACE_PRODUCT_DS = 45,
		REXRobot_FrameDesign = 46,
		kREXInterfaceTypeLayout = 47,
		kREXInterfaceTypeLong = 48,
		kREXInterfaceTypeTrans = 49,
		kREXInterfaceTypeAnchages = 50,
		REX_RBV_INTERFACE_TYPE_BEGIN = SOLRADEX, // 022's steel settings: the hosts whose own steels they take (its sibling check compares 3 and 4)
		REX_RBV_INTERFACE_TYPE_END = AutoCAD,
		ID_ICE = 53,
		ID_RELEASE = 54,
		Region = 55,
		rmNEXUS_STEEL_CONNECTION = 56,
		Windows = SOLRADEX, // 024's detailing-host factory: the host's own (Windows) program, as against RASS
		OnlyModel = 58,
		TS = 60,
		INTRF_API = TS, // 027's start: the analysis program's joint tool
		ST = 61,
		ToBaseUnits = 62 // 007 writes the joint's values in it: base units, the inverse of its reads from the joint
	}

	/// <summary>How many extensions the engine runs at once.</summary>
	public enum REXMode
	{
		Single = 0,
		Default = Single,
		REX_EM_standalone = Single,
		rmRelative = Single,
		Multi = 1,
		Interactive = Multi,
		PFS = Multi,
		MODE_AUX = Multi,
		REX_MODE_USER = Multi,
		REX_CONTROLLED = Multi, // 016's start in the BIM host, as 010's and 022's (Editing, PFS)
		Editing = Multi
	}

	/// <summary>How the extension's window is hosted.</summary>
	public enum REXControlMode
	{
		Modal = 0,
		ModalDialog = Object, // 003's start in the BIM host: the main form shown modal, the start waits on it
		MODAL = Modal,
		REXControlModal = Modal,
		REX_CONTROL_MODE_DIALOG = Object, // 004, 012, 020: the joint dialog that the analysis program waits on (Show runs Object modal)
		Normal = Modal,
		NONE = Modal,
		Modeless = 1,
		REXControlNotModal = Modeless,
		REXControlModeNonModal = Modeless,
		Control = 2,
		REXControlModeControl = Control,
		REXControlControl = Control,
		CONTROL = Control,
		INTERFACE = Object, // 022's start in the BIM host: the main form shown modal, as 010's (Revit)
		Swing = 3,
		REXControlModeChild = Swing,
		Object = 4,
		rcmAne = Object,
		REX_ECM_view_plate = Object,
		CONTROL_KEYIN = Object, // 027's start: the joint dialog that the analysis program waits on, as 007's REX_ECM_view_plate
		Revit = Object,
		REX_CLOSE_ON_HIDE = Object, // 016's start in the BIM host
		Background = 5
	}

	/// <summary>Result of an extension run, read back by its start from Context.Extension.Result.</summary>
	public enum REXResultType
	{
		Unknown = 0,
		Ok = 1,
		OK = Ok,
		OkModify = Ok,
		Succeeded = Ok, // 016: what its start maps to the host's Succeeded
		Cancel = 2,
		Canceled = Cancel,
		Cancelled = Cancel, // 016: what its start maps to the host's Cancelled
		REX_RESULT_HALT = Cancel,
		Cleared = 3,
		NotCleared = 4,
		Warning = 5,
		WARNING = Warning,
		Error = 6,
		Failed = Error, // 016: what its start maps to the host's Failed
		REX_RESULT_IMMEDIATE_EXIT = Error,
		INFORMATION = 7
	}

	/// <summary>Unit system of the host document.</summary>
	public enum REXUnitsSystemType
	{
		Metric = 0,
		MetricUnitsSystem = Metric,
		METRIC = Metric,
		SI = Metric,
		UNITS_SI = Metric,
		eSI = Metric,
		rst_usSI = Metric,
		kREXMetricUnits = Metric,
		EI = Metric,
		Imperial = 1,
		IngUnitsSystem = Imperial,
		IMPERIAL = Imperial,
		US = Imperial,
		REX_UNITS_SYSTEM_IMPERIAL = Imperial,
		REX_IMPERIAL = Imperial,
		kREXImperialUnits = Imperial,
		UNITS_SYSTEM_NONE = 2
	}

	/// <summary>Licence level that the system reports (REXSystem.Level).</summary>
	public enum REXLevel
	{
		Lower = 0,
		Demo = Lower
	}

	/// <summary>Weight of an error added to the engine's error list.</summary>
	public enum REXErrorLevel
	{
		REX_MESSAGE_INFO = 0,
		REXInformation = REX_MESSAGE_INFO,
		rst_el_Information = REX_MESSAGE_INFO,
		REXERROR_INFORMATION = REX_MESSAGE_INFO,
		Info = REX_MESSAGE_INFO,
		rMomentumLow = REX_MESSAGE_INFO, // 016's error log: message, warning, error
		Ok = REX_MESSAGE_INFO,
		Classic = REX_MESSAGE_INFO,
		ERRMSG_WARNING_OK = REX_MESSAGE_INFO,
		Warning = 1,
		REX_MESSAGE_WARNING = Warning,
		REXErrorMinor = Warning,
		RE_ERROR_WARNING = Warning,
		REXERROR_WARNING = Warning,
		rMomentumMedium = Warning,
		Error = 2,
		REX_MESSAGE_ERROR = Error,
		Not_OK = Error,
		rst_el_Error = Error,
		error = Error,
		REXERROR_ERROR = Error,
		I_ERR = Error,
		RE_USER_ERROR = Error,
		REX_ERROR_ERROR = Error,
		ERROR = Error,
		rMomentumHigh = Error,
		FatalError = 3,
		Fatal = FatalError,
		REXErrorLevel_Critical = FatalError,
		critical = FatalError,
		Critical = FatalError,
		STOP = FatalError,
		REXErrorLevel_Stop = FatalError
	}

	/// <summary>Kind of a command sent to an extension through IREXApplication.Command.</summary>
	public enum REXCommandType
	{
		Run = 0,
		REX_CommandRun = Run,
		REXCommandRun = Run,
		CUSTOMCOMMAND = Run,
		rmCALL_COMMAND = Run,
		PROGRAM_COMMAND = Run,
		TEXTCOMMAND = Run,
		Query = 1,
		REX_CommandQuery = Query,
		REXCommandQuery = Query,
		GetInformation = Query,
		GetAPIInterface = Query,
		rmEXISTS = Query,
		Close = 2,
		CLOSE = Close,
		Help = 3,
		HELP = Help,
		OpenHelp = Help,
		About = 4,
		ABOUT = About,
		OpenAbout = About,
		CallUserInterface = 5,
		UI = CallUserInterface,
		RunContext = 6,
		OK = RunClose, // a joint dialog's OK (004, 007, 012, 020, 027): run, then close, as the engine runs RunClose
		CalculateAndAccept = OK,
		Cancel = 8,
		CheckUserJoin = Close, // 003's and 024's main forms: the close asked of the engine, as 004's CLOSE (a bool back)
		Select = 10,
		Modify = 11,
		Command = Modify, // 007's and 027's (Modify) notices from the analysis program (RASS:Refresh ...): handled by the module, not a run
		Notify = 12,
		CalculateAndShowResults = 13,
		SHOW_REPORT = CalculateAndShowResults,
		Transfer = 14,
		Open = 15,
		Integration = 16,
		DirectInterface = Query, // 002's steel-connection manager asks a module for its API ("APIInterface")
		Customization = 18,
		Control = 19,
		CanRunCommand = 20,
		CSC = 21,
		Status = 22,
		RunClose = 23
	}

	/// <summary>Stage of the extension that errors are reported under.</summary>
	public enum REXErrorContext
	{
		Create = 0,
		Setup = 1,
		Calc = 2
	}

	/// <summary>Which version an application reports through IREXApplication.GetVersion.</summary>
	public enum REXVersionType
	{
		Main = 0,
		VER_PRODUCT = Main,
		MODULE = Main,
		Version = Main,
		REX_VERSION_APP = Main,
		ProductValue = 8, // 003's GetVersion: a case of its own beside Main
		Release = Main,
		Active = Main,
		VERSION_CURRENT = Main,
		Common = 1,
		VER_BASEMODULE_INTERNAL = Common,
		COMMON = Common,
		REX_VERSION_CORE = Engine,
		REX_VERSION_REX = Common,
		Controls = 2,
		// the controls and maths modules are built into the base module here: one version
		VER_CONTROLMODULE = Common,
		CONTROLS = Controls,
		Math = 3,
		VER_MATHMODULE = Common,
		MATH = Math,
		Engine = 4,
		VER_PRODUCT_INTERNAL = Engine,
		RUNTIME = Engine,
		Framework = Engine,
		Date = 5,
		CHMLibraryValue = 6,
		ModulesValue = 7,
		Autodesk = Common, // 007's GetVersion: its base-module version
		Test = 9,
		Streaming = Engine, // 007's GetVersion: its product-internal version
		REX_VERSION_ROBOT = 11,
		REX_VERSION_SCIA = 12,
		SteelConnection = 13,
		TopConnection = 14,
		FeatheringConnection = 15,
		EngineConnection = 16,
		LibraryConnection = 17,
		File = 18,
		Model = 19,
		V1_10 = 20,
		VERSION_LAST = Common, // 027's GetVersion: its base-module version
		VERSION_FIRST = 22,
		VERSION_PREVIOUS = 23,
		VERSION_NEXT = Engine // 027's GetVersion: its product-internal version
	}
}
