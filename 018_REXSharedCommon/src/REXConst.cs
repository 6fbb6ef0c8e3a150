/*
 * Holds shared string and number constants that other code uses as keys, names, file names and
 * registry paths. Three nested structs group the journaling, regional-settings and run-context
 * keys. Most members are compile-time constants. The two version names, the connection string and
 * REX_Civil3DProgIdApp are instead properties that compute their value on each read. The other
 * files build their REXEnvironment instances from ENG_DedicatedVersionName, and REXAccessibility
 * uses ENG_ResModuleDescription as the resource name for module descriptions.
 */
using System;
using Autodesk.REX.Common;
using REXAPI = Autodesk.REX.Common;

namespace REX.Shared.Common
{
    public static class REXConst
    {
        /// <summary>
        /// These are two distinct strings, so code that compares against one spelling will not
        /// match the other.
        /// </summary>
        public const string REX_Name = "Extensions";
        public const string REX_NameInternal = "REX_Extensions";
        
        /// <summary>
        /// Read through REXVersionControl at run time instead of being declared const. Callers
        /// therefore see the value that class gives when they run, not a copy fixed into their own
        /// assembly when it was compiled.
        /// </summary>
        public static string ENG_DedicatedCompatibileVersionName
        {
            get { return REXVersionControl.ENG_DedicatedCompatibileVersionName; }
        }

        /// <summary>
        /// Every REXEnvironment in the shown code is built from this value, including the one that
        /// finds the server executable for registration. Changing it moves all module, resource and
        /// assembly lookups.
        /// </summary>
        public static string ENG_DedicatedVersionName
        {
            get { return REXVersionControl.ENG_DedicatedVersionName; }
        }

        /// <summary>
        /// Declared as long, while the server Language property in this program is an int, so
        /// passing it there needs an explicit cast.
        /// </summary>
        public const long ENG_ResDefaultLanguage = 48;

		/// <summary>
		/// Default culture, in the language-region form that CultureInfo accepts.
		/// </summary>
		public const string ENG_ResDefaultCulture = "pl-PL";

        /// <summary>
        /// Stored without the leading dot, so callers add it when building a file name, for example
        /// "a" + "." + REXFileExtensionName gives a.rxd.
        /// </summary>
        public const string REXFileExtensionName = "rxd";
        public const string REXFileExtensionNameTemp = "rxt";
        
        /// <summary>
        /// Held as a string, so it must be parsed before it can be used as a numeric port.
        /// </summary>
        public const string SRV_ChannelPort = "9191";
        public const string SRV_MutexName = "AREXService";
        public const string ENG_RegKey = "SOFTWARE\\Autodesk";
        /// <summary>
        /// Registry path under Wow6432Node, where 64-bit Windows keeps the 32-bit view of
        /// HKLM\SOFTWARE; ENG_RegKey is the matching plain path.
        /// </summary>
        public const string ENG_RegKey64 = "SOFTWARE\\Wow6432Node\\Autodesk";
        public const string ENG_RegKeyREX = "REX";
        public const string ENG_RegKeyValLang = "Language";
        public const string ENG_RegKeyCultureInfo = "CultureInfo";
        public const string ENG_RegKeyVersionName = "VersionName";
        public const string ENG_RegKeyVal = "Engine";
        public const string ENG_RegKeyVersion = "Version";
        
        public const string ENG_RegKeyValDir = "Directories";
        public const string ENG_RegKeyValContexts = "Contexts";
        public const string ENG_RegKeyValUserMod = "UserModules";
        public const string ENG_RegKeyValMod = "Modules";
        public const string ENG_RegKeyValDoc = "Documents";
        public const string ENG_RegKeyValRoot = "Root";

        public const string ENG_LocConfiguration = "Configuration";
        public const string ENG_LocAssemblyCache = "AssemblyCache";
        public const string ENG_LocAssemblies = "Assemblies";
        public const string ENG_LocModulesShared = "Shared";
        public const string ENG_LocModulesSharedSOLRADEX = "Shared.SOLRADEX";
        public const string ENG_LocModulesSharedRobot = "Shared.Robot";
        public const string ENG_LocModulesSharedRevit = "Shared.Revit";

        /// <summary>
        /// Relative path with a backslash separator, meant to be joined to a base folder rather
        /// than used alone.
        /// </summary>
        public const string ENG_UserLocationBase = "Autodesk\\REX";

        /// <summary>
        /// The settings file names include their .xml extension, but ENG_FileUnitsPrefix is only a
        /// prefix that callers must complete.
        /// </summary>
        public const string ENG_FileModulesConfiguration = "REX.xml";
        public const string ENG_FileSettings = "settings.xml";		
        public const string ENG_FilePreferences = "preferences.xml";
        public const string ENG_FileUnitsPrefix = "units";
        
        /// <summary>
        /// Same ProgID text that REXApplicationServer.Create passes to COMObject.Create as a
        /// literal, so the two must be kept equal by hand.
        /// </summary>
        public const string AREX_Application = "AREX.Application";

        public const string REX_RevitName = "Revit";
        public const string REX_RevitSubNameStructure = "Structure";
        public const string REX_RevitSubNameArchitecture = "Architecture";
        public const string REX_RevitSubNameMEP = "MEP";
        public const string REX_ESOPName = "ESOP";
        public const string REX_RCadName = "RCad";
        public const string REX_SOLRADEXName = "SOLRADEX";
        public const string REX_RobotName = "Robot";
        public const string REX_CBSProName = "CBSPro";
        public const string REX_Civil3DName = "Civil3D";
        public const string REX_InventorName = "Inventor";

        public const string ENG_ProductXML = "product.xml";
        public const string REX_ProductTrademarksFile = "REX_ProductTrademarksFile";
        public const string REX_ProductResIcon = "REX_Icon";
        public const string REX_ProductDataSubscriptionIcon = "SubscriptionIcon";
        public const string REX_ProductResAbout = "REX_AboutBitmap";
        public const string REX_ProductDataName = "REX_ProductName";
        public const string REX_ProductDataSubName = "REX_ProductSubName";
        public const string REX_ProductDataSubNameDefault = "REX_ProductSubNameDefault";
        public const string REX_ProductDataURL = "REX_URL";
        public const string REX_ProductDataFeedbackURL = "REX_FeedbackURL";
        public const string REX_ProductDataURLDesc = "REX_URLDescription";
        
		public const string REX_ProductRefObject = "REX_ProductObject";
        public const string REX_Options = "REX_Options";
        public const string REX_Options_Subscription = "subscription";
        public const string REX_Language = "REX_Language";
        public const string REX_AdditionalVersionName = "REX_AdditionalVersionName";
        public const string REX_Bitmap_About = "REX_Bitmap_About";
        public const string REX_ProductDataBitmap_16 = "REX_Bitmap_16";
        public const string REX_ProductDataBitmap_32 = "REX_Bitmap_32";

        /// <summary>
        /// These structs only group constants; they have no fields, so creating an instance of one
        /// has no use.
        /// </summary>
        public struct Journaling
        {
            public const string ModuleName = "REXJournalingModuleName";
            public const string ModuleData = "REXJournalingModuleData";

        }

        public struct RegionalSettings
        {
            public const string Data_CommandDescription = "CommandDescription";
            public const string Data_CommandImage = "CommandImage";
        }
  
        /// <summary>
        /// Host context names repeat values of the REX_*Name constants above; for example
        /// RunContext.CBS equals REX_CBSProName, so either can be compared against a stored
        /// context.
        /// </summary>
        public struct RunContext
        {
            public const string Civil3D = "Civil3D";
            public const string Inventor = "Inventor";
            public const string RCad = "RCad";
            public const string Robot = "Robot";
            public const string Revit = "Revit";
            public const string ESOP = "ESOP";
            public const string CBS = "CBSPro";
            public const string OperationClear = "OperationClear";
            public const string OperationEditTemplate = "OperationEditTemplate";

            // subcontext used in RCad
            public const string RCadCreate = "SOLRADEXCreate";
            /// <summary>
            /// The member names start with RCad but the stored values use a different prefix, so
            /// match incoming strings against the values, not the names.
            /// </summary>
            public const string RCadModify = "SOLRADEXModify";
            public const string RCadMcopy = "SOLRADEXMcopy";
            public const string RCadUpdate = "SOLRADEXUpdate";
            public const string RCadGenerate = "SOLRADEXGenerate";
            public const string RCadFormwork = "SOLRADEXFormwork";
            public const string RCadCreate3d = "SOLRADEXCreate3d";
            public const string RCadCreate3dShape = "SOLRADEXCreate3dShape";
            public const string RCadCreateShape = "SOLRADEXCreateShape";

            // subcontext used in general
            public const string QueryUserInterface = "UserInterface";
            /// <summary>
            /// Paired with QueryUserInterface; these two values are query subcontexts, not host
            /// names.
            /// </summary>
            public const string QueryAPIInterface = "APIInterface";
        }
        
        /// <summary>
        /// Calls REXConfiguration.Initialize with this assembly on every read before it looks up
        /// the configured ProgID, so each access pays that cost. When the configured value is null
        /// or empty, a fixed fallback ProgID is returned instead.
        /// </summary>
        public static string REX_Civil3DProgIdApp
        {
            get
            {
                REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
                if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.ProgId))
                {
                    return "AeccXUiLand.AeccApplication.8.0";
                }
                return REXConfiguration.Control.Civil3D.ProgId;
            }
        }
        
        public const string REX_ProductVersion = "ProductVersion";
        
        public const string REX_RevitObjectElements = "Elements";
        public const string REX_RevitObjectCommandData = "ExternalCommandData";
        public const string REX_RevitDataMessage = "Message";

        public const string REX_Civil3DObject = "Civil3DApplication";
        public const string REX_Civil3DACadObject = "Civil3DACadApplication";
        public const string REX_Civil3DWorkspace = "Civil 3D";

        public const string REX_RCadObject = "RCad";
        public const string REX_RCadACadObject = "RCadACad";
        public const string REX_RCadRootObject = "RCadRoot";
        /// <summary>
        /// These database file names already include their extension, unlike REXFileExtensionName,
        /// so they can be joined to a folder directly.
        /// </summary>
        public const string REX_RCadDataBaseBar = "bar_rex.mdb";
        public const string REX_RCadDataBaseBarImperial = "bar_rex_imperial.mdb";

        public const string REX_RobotApplicationObject = "RobotApplication";
        public const string REX_RobotRnfProjectObject = "RobotRnfProjectObject";

        public const string REX_InventorApplicationObject =  "InventorApplication";

        public const string REX_RootObject = "RootObject";

        public const string REX_ManagerCommand_Hide = "ManagerCommand_Hide";
        public const string REX_ParametersName = "Extensions.Parameters";
        public const string RCT_Geom_Mode = "RCT:GEOM";
        public const string RCT_Reinf_Mode = "RCT:REINF";
        public const string RCT_Geom_Dim_Fixed_Enabled = "RCT:FIXED_ON";
        public const string RCT_Geom_Dim_Fixed_Disabled = "RCT:FIXED_OFF";
        public const string REX_LevelsRefresh = "REFRESH";
        /// <summary>
        /// ENG_SystemRefParent and ENG_SystemRefParentCurrent differ only by a suffix, so prefix
        /// matching cannot tell them apart; compare whole strings.
        /// </summary>
        public const string ENG_SystemRefParent = "REX_Parent";
        public const string ENG_SystemRefParentCurrent = "REX_ParentCurrent";
        public const string ENG_SystemRefRunContext = "REX_RunContext";
        public const string ENG_SystemRefVerifySelection = "REX_VerifySelection";
        public const string ENG_SystemRefNoUI = "REX_NoUI";
        public const string ENG_SystemRefTemplatePath = "REX_TemplatePath";

        public const string ENG_SystemNoMessageForOverwrite = "REX_NoMessageForOverwrite";
        
        /// <summary>
        /// Resource string name that REXAccessibility.GetModuleDescription asks for in a module's
        /// Texts resources.
        /// </summary>
        public const string ENG_ResModuleDescription = "REX_ModuleDescription";
        public const string ENG_ResVersionInfo = "REX_VersionInfo";
        public const string REX_InteractiveCommandQuery = "REX_InteractiveCommandQuery";
        public const string REX_InteractiveCommandCall = "REX_InteractiveCommandCall";

        /// <summary>
        /// Delegates to REXVersionControl on each read, like the version-name properties above.
        /// </summary>
        public static string REX_RCadConnection
        {
            get { return REXVersionControl.REX_RCadConnection; }
        }

        public const string ENG_UnitDataId = "Id";
        public const string ENG_UnitDataIdInterface = "IdInterface";
        public const string ENG_UnitData = "Data";
        public const string ENG_UnitDataSuffix = "Suffix";
        public const string ENG_Units = "Units";
        public const string ENG_InterfaceUnits = "InterfaceUnits";
    }
}
