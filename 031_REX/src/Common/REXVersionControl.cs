using System;

namespace REX.Common
{
  ///<summary>REX primary version control</summary>
  static class REXVersionControl
  {    
    /// <summary>
    /// Reference to ENG_Validity field
    /// </summary>
    public const string ENG_ValidityText="The Beta version of Extensions {1} has expired on {0}";    

    /// <summary>
    /// Informations for auto detection x64 architecture
    /// </summary>
    public static bool IsX64Architecture
    {
      get
      {
        // Pointer size is 8 bytes only in a 64-bit process, so this reports the process bitness,
        // not the operating system's.
        return IntPtr.Size == 8;
      }
    }

    /// <summary>
    /// Dedicated Validity
    /// </summary>
    private static Nullable<DateTime> validity = null;
    /// <summary> 
    /// Return Dedicated Validity Date
    /// </summary>
    public static Nullable<DateTime> ENG_Validity
    {
      get
      {
          // Always returns null regardless of the backing field, so no validity date is ever
          // enforced through this property.
          return null;
      }
    }

    /// <summary> 
    /// Return Dedicated Compatibile VersionName
    /// </summary>
    public static string ENG_DedicatedCompatibileVersionName
    {
      get
      {
        // Initialize is called on every property read, before Control is inspected.
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        // A missing or empty configured value falls back to the fixed default below.
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.CompatibileVersionName))
        {
          return "2010";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.CompatibileVersionName;
      }
    }

    /// <summary> 
    /// Return Dedicated Version Name
    /// </summary>
    public static string ENG_DedicatedVersionName
    {
      get
      {
        // Same fallback pattern as above: an empty configured value yields the built-in default.
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.VersionName))
        {
          return "2011";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.VersionName;
      }
    }

    /// <summary> 
    /// Return Dedicated ACad Version Name
    /// </summary>
    public static string REX_ACadVersion
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        // The default holds two versions in one string separated by a semicolon; callers must
        // split it.
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.Versions))
        {
          return "18.1;19.0";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.Versions;
      }
    }

    /// <summary> 
    /// Return Dedicated ACad Product SOLRADEX
    /// </summary>
    public static string REX_ACadProductSOLRADEX
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.ACADPlatform))
        {
          return "9030";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.ACADPlatform;
      }
    }

    /// <summary> 
    /// Return Dedicated ACad Product Civil3D
    /// </summary>
    public static string REX_ACadProductCivil3D
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ACADPlatform))
        {
          return "9000";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ACADPlatform;
      }
    }

    /// <summary> 
    /// Return Dedicated SOLRADEX Connection
    /// </summary>
    public static string REX_RCadConnection
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.Connection))
        {
          return "RCad2";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.SOLRADEX.Connection;
      }
    }

    /// <summary> 
    /// Return Dedicated Civil3D Connection
    /// </summary>
    public static string REX_Civil3DConnection
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.Civil3D.Connection))
        {
          // The default connection name is derived from the version name, for example "Civil3D" +
          // "2011" gives "Civil3D2011" when no version name is configured either.
          return "Civil3D"+ENG_DedicatedVersionName;
        }
        return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.Connection;
      }
    }


  } // REXVersionControl

#region REXTexts

  /// <summary>
  /// All rex source texts from resources
  /// </summary>
  static class REXTexts
  {
    /// <summary>Fail to validate assembly strongName</summary>
    public const string REXRSAProtectionFail = @"REXRSAProtectionFail";
    /// <summary>Fail to registry options small version</summary>
    public const string REXMainContextBadVersion = @"REXMainContextBadVersion";
    /// <summary>Fail to registry options not supported</summary>
    public const string REXMainContextNotSupported = @"REXMainContextNotSupported";
    /// <summary>Load all references data</summary>
    public const string REXProgressLoad = @"REXProgressLoad";
    /// <summary>Extensions parameters binding progress</summary>
    public const string REXParametersBinding = @"REXParametersBinding";
    /// <summary>Attempt open with newer version</summary>
    public const string REXMessageNewerExtensionData = @"REXMessageNewerExtensionData";
    /// <summary>User restriction level 0</summary>
    public const string REXLevelLow = @"REXLevelLow";
    /// <summary>User restriction level 1</summary>
    public const string REXLevelHi = @"REXLevelHi";
    /// <summary>User restriction level 2</summary>
    public const string REXLevelFree = @"REXLevelFree";
    /// <summary>REX Initialization</summary>
    public const string REXInitialization = @"REXInitialization";
    /// <summary>Open or Save filter</summary>
    public const string REXFileFilter = @"REXFileFilter";
    /// <summary>Error message for Open unknow file</summary>
    public const string REXErrorFileFilter = @"REXErrorFileFilter";


    /// <summary>
    /// Returns a text from the system resources
    /// </summary>
    /// <param name="System"></param>
    /// <param name="TextName"></param>
    /// <returns></returns>
    public static string GetSystemText(Autodesk.REX.Common.IREXSystem System, string TextName)
    {
      // TextName is a resource key, one of the REXTexts constants, not display text; the looked-up
      // string is what is shown.
      return System.Resources.Text(TextName);
    }

  } // REXTexts

#endregion // REXTexts

#region REXConst
  ///<summary>
  ///Rex constants data
  ///</summary>
  static class REXConst
  {
    /// <summary>V2010 dedicated extensions name for system parameters/parser/descriptors</summary>
    public const string REX_Name = @"Extensions";
    /// <summary>V2010 dedicated extensions name for system parameters/parser/descriptors</summary>
    public const string REX_NameInternal = @"REX_Extensions";

    /// <summary>Default REX language ID</summary>
    public const long ENG_ResDefaultLanguage = 48;
    /// <summary>Default REX language Culture for regional information</summary>
    public const string ENG_ResDefaultCulture = @"pl-PL";

    /// <summary>Extension name for REX files</summary>
    public const string REXFileExtensionName = @"rxd";
    /// <summary>Extension name for Temporary REX files</summary>
    public const string REXFileExtensionNameTemp = @"rxt";

    /// <summary>REX service Channel name</summary>
    public const string SRV_ChannelPort = @"9191";
    /// <summary>REX Service mutex name</summary>
    public const string SRV_MutexName = @"AREXService";

    /// <summary>Registry main section</summary>
    public const string ENG_RegKey = @"SOFTWARE\Autodesk";
    /// <summary>Registry main section in 64 bit machine</summary>
    public const string ENG_RegKey64 = @"SOFTWARE\Wow6432Node\Autodesk";

    /// <summary>Registry REX section</summary>
    public const string ENG_RegKeyREX = @"REX";
    /// <summary>Registry Value Language</summary>
    public const string ENG_RegKeyValLang = @"Language";

    /// <summary>Registry Value CultureInfo</summary>
    public const string ENG_RegKeyCultureInfo = @"CultureInfo";

    /// <summary>Registry Value VersionName for current user</summary>
    public const string ENG_RegKeyVersionName = @"VersionName";

    /// <summary>Registry REX Engine section</summary>
    public const string ENG_RegKeyVal = @"Engine";

    /// <summary>Registry REX Version section</summary>
    public const string ENG_RegKeyVersion = @"Version";

    /// <summary>Registry REX directories section</summary>
    public const string ENG_RegKeyValDir = @"Directories";

    /// <summary>Registry REX Contexts section takes path of context folder</summary>
    public const string ENG_RegKeyValContexts = @"Contexts";
    /// <summary>Registry REX User componetns section</summary>
    public const string ENG_RegKeyValUserMod = @"UserModules";
    /// <summary>Registry REX Components section</summary>
    public const string ENG_RegKeyValMod = @"Modules";
    /// <summary>Registry REX Documents section</summary>
    public const string ENG_RegKeyValDoc = @"Documents";
    /// <summary>Registry REX Root section</summary>
    public const string ENG_RegKeyValRoot = @"Root";

    /// <summary>Configuration folder in Foundation common folder</summary>
    public const string ENG_LocConfiguration = @"Configuration";
    /// <summary>Assembly cache folder inside Foundation common folder</summary>
    public const string ENG_LocAssemblyCache = @"AssemblyCache";
    /// <summary>Default Assemblies folder</summary>
    public const string ENG_LocAssemblies = @"Assemblies";
    /// <summary>Default common components location</summary>
    public const string ENG_LocModulesShared = @"Shared";
    /// <summary>Default common SOLRADEX components location</summary>
    public const string ENG_LocModulesSharedSOLRADEX = @"Shared.SOLRADEX";
    /// <summary>Default common Robot components location</summary>
    public const string ENG_LocModulesSharedRobot = @"Shared.Robot";
    /// <summary>Default common Revit components location</summary>
    public const string ENG_LocModulesSharedRevit = @"Shared.Revit";
    /// <summary>User location for down displacement from ApplicationsData folder</summary>
    public const string ENG_UserLocationBase = @"Autodesk\REX";

    /// <summary>Default Modules configuration file</summary>
    public const string ENG_FileModulesConfiguration = @"REX.xml";
    /// <summary>Default local settings</summary>
    public const string ENG_FileSettings = @"settings.xml";
    /// <summary>Default local preferences</summary>
    public const string ENG_FilePreferences = @"preferences.xml";
    /// <summary>Default units format preferences start custom segment like units.SAP.xml</summary>
    public const string ENG_FileUnitsPrefix = @"units";

    /// <summary>Application name</summary>
    public const string AREX_Application = @"AREX.Application";
    /// <summary>Revit product name</summary>
    public const string REX_RevitName = @"Revit";
    /// <summary>Revit Structure sub name</summary>
    public const string REX_RevitSubNameStructure = @"Structure";
    /// <summary>Revit Architecture sub name</summary>
    public const string REX_RevitSubNameArchitecture = @"Architecture";
    /// <summary>Revit MEP sub name</summary>
    public const string REX_RevitSubNameMEP = @"MEP";
    /// <summary>ESOP product name</summary>
    public const string REX_ESOPName = @"ESOP";
    /// <summary>RCad product name</summary>
    public const string REX_RCadName = @"RCad";
    /// <summary>SOLRADEX product name</summary>
    public const string REX_SOLRADEXName = @"SOLRADEX";
    /// <summary>Robot product name</summary>
    public const string REX_RobotName = @"Robot";
    /// <summary>CBS Pro product name</summary>
    public const string REX_CBSProName = @"CBSPro";
    /// <summary>Civil 3D product name</summary>
    public const string REX_Civil3DName = @"Civil3D";
    /// <summary>Inventor product name</summary>
    public const string REX_InventorName = @"Inventor";
    /// <summary>Product description file</summary>
    public const string ENG_ProductXML = @"product.xml";
    /// <summary>Product trademarks file key</summary>
    public const string REX_ProductTrademarksFile = @"REX_ProductTrademarksFile";
    /// <summary>Product icon resource key</summary>
    public const string REX_ProductResIcon = @"REX_Icon";
    /// <summary>Product subscription icon key</summary>
    public const string REX_ProductDataSubscriptionIcon = @"SubscriptionIcon";
    /// <summary>Product about bitmap resource key</summary>
    public const string REX_ProductResAbout = @"REX_AboutBitmap";
    /// <summary>Product data name key</summary>
    public const string REX_ProductDataName = @"REX_ProductName";
    /// <summary>Product data sub name key</summary>
    public const string REX_ProductDataSubName = @"REX_ProductSubName";
    /// <summary>Product data default sub name key</summary>
    public const string REX_ProductDataSubNameDefault = @"REX_ProductSubNameDefault";
    /// <summary>Product data URL key</summary>
    public const string REX_ProductDataURL = @"REX_URL";
    /// <summary>Product data feedback URL key</summary>
    public const string REX_ProductDataFeedbackURL = @"REX_FeedbackURL";
    /// <summary>Product data URL description key</summary>
    public const string REX_ProductDataURLDesc = @"REX_URLDescription";
    /// <summary>Product object reference key</summary>
    public const string REX_ProductRefObject = @"REX_ProductObject";
    /// <summary>Options key</summary>
    public const string REX_Options = @"REX_Options";
    /// <summary>Subscription option</summary>
    public const string REX_Options_Subscription = @"subscription";
    /// <summary>Language key</summary>
    public const string REX_Language = @"REX_Language";
    /// <summary>Additional version name key</summary>
    public const string REX_AdditionalVersionName = @"REX_AdditionalVersionName";
    /// <summary>About bitmap key</summary>
    public const string REX_Bitmap_About = @"REX_Bitmap_About";
    /// <summary>Small product bitmap key</summary>
    public const string REX_ProductDataBitmap_16 = @"REX_Bitmap_16";
    /// <summary>Large product bitmap key</summary>
    public const string REX_ProductDataBitmap_32 = @"REX_Bitmap_32";
    /// <summary>Levels refresh command</summary>
    public const string REX_LevelsRefresh = @"REFRESH";
    /// <summary>Manager hide command</summary>
    public const string REX_ManagerCommand_Hide = @"ManagerCommand_Hide";
    /// <summary>Parameters name</summary>
    public const string REX_ParametersName = @"Extensions.Parameters";
    /// <summary>Parent window reference key</summary>
    public const string ENG_SystemRefParent = @"REX_Parent";
    /// <summary>Current parent window reference key</summary>
    public const string ENG_SystemRefParentCurrent = @"REX_ParentCurrent";
    /// <summary>Run context reference key</summary>
    public const string ENG_SystemRefRunContext = @"REX_RunContext";
    /// <summary>Verify selection reference key</summary>
    public const string ENG_SystemRefVerifySelection = @"REX_VerifySelection";
    /// <summary>No user interface reference key</summary>
    public const string ENG_SystemRefNoUI = @"REX_NoUI";
    /// <summary>Template path reference key</summary>
    public const string ENG_SystemRefTemplatePath = @"REX_TemplatePath";
    /// <summary>No message for overwrite reference key</summary>
    public const string ENG_SystemNoMessageForOverwrite = @"REX_NoMessageForOverwrite";
    /// <summary>Product version key</summary>
    public const string REX_ProductVersion = @"ProductVersion";
    /// <summary>Revit elements object key</summary>
    public const string REX_RevitObjectElements = @"Elements";
    /// <summary>Revit command data object key</summary>
    public const string REX_RevitObjectCommandData = @"ExternalCommandData";
    /// <summary>Revit message data key</summary>
    public const string REX_RevitDataMessage = @"Message";
    /// <summary>Civil 3D application object key</summary>
    public const string REX_Civil3DObject = @"Civil3DApplication";
    /// <summary>Civil 3D ACad application object key</summary>
    public const string REX_Civil3DACadObject = @"Civil3DACadApplication";
    /// <summary>Civil 3D workspace name</summary>
    public const string REX_Civil3DWorkspace = @"Civil 3D";
    /// <summary>RCad object key</summary>
    public const string REX_RCadObject = @"RCad";
    /// <summary>RCad ACad object key</summary>
    public const string REX_RCadACadObject = @"RCadACad";
    /// <summary>RCad root object key</summary>
    public const string REX_RCadRootObject = @"RCadRoot";
    /// <summary>RCad bar data base file</summary>
    public const string REX_RCadDataBaseBar = @"bar_rex.mdb";
    /// <summary>RCad imperial bar data base file</summary>
    public const string REX_RCadDataBaseBarImperial = @"bar_rex_imperial.mdb";
    /// <summary>Robot application object key</summary>
    public const string REX_RobotApplicationObject = @"RobotApplication";
    /// <summary>Robot reinforcement project object key</summary>
    public const string REX_RobotRnfProjectObject = @"RobotRnfProjectObject";
    /// <summary>Inventor application object key</summary>
    public const string REX_InventorApplicationObject = @"InventorApplication";
    /// <summary>Root object key</summary>
    public const string REX_RootObject = @"RootObject";
    /// <summary>Geometry mode</summary>
    public const string RCT_Geom_Mode = @"RCT:GEOM";
    /// <summary>Reinforcement mode</summary>
    public const string RCT_Reinf_Mode = @"RCT:REINF";
    /// <summary>Fixed geometry dimensions enabled</summary>
    public const string RCT_Geom_Dim_Fixed_Enabled = @"RCT:FIXED_ON";
    /// <summary>Fixed geometry dimensions disabled</summary>
    public const string RCT_Geom_Dim_Fixed_Disabled = @"RCT:FIXED_OFF";
    /// <summary>Module description resource key</summary>
    public const string ENG_ResModuleDescription = @"REX_ModuleDescription";
    /// <summary>Version info resource key</summary>
    public const string ENG_ResVersionInfo = @"REX_VersionInfo";
    /// <summary>Interactive command query key</summary>
    public const string REX_InteractiveCommandQuery = @"REX_InteractiveCommandQuery";
    /// <summary>Interactive command call key</summary>
    public const string REX_InteractiveCommandCall = @"REX_InteractiveCommandCall";

    /// <summary>Journaling data keys</summary>
    public struct Journaling
    {
      /// <summary>Journaling section module database key name</summary>
      public const string ModuleName = @"REXJournalingModuleName";
      /// <summary>Journaling section module database key data</summary>
      public const string ModuleData = @"REXJournalingModuleData";
    }

    // RUN Context
    /// <summary>Context for REX RUN mode</summary>
    public struct RunContext
    {
      /// <summary>Autodesk Civil 3D</summary>
      public const string Civil3D = @"Civil3D";
      /// <summary>Autodesk Inventor</summary>
      public const string Inventor = @"Inventor";
      /// <summary>Autodesk Concrete RCad</summary>
      public const string RCad = @"RCad";
      /// <summary>Autodesk Robot Structural Analysis</summary>
      public const string Robot = @"Robot";
      /// <summary>Autodesk Revit</summary>
      public const string Revit = @"Revit";
      /// <summary>Autodesk ESOP</summary>
      public const string ESOP = @"ESOP";
      /// <summary>Autodesk CBS Pro</summary>
      public const string CBS = @"CBSPro";
      /// <summary>Clearing operation</summary>
      public const string OperationClear = @"OperationClear";
      /// <summary>Edit template operation</summary>
      public const string OperationEditTemplate = @"OperationEditTemplate";

      /// <summary>SOLRADEX creation operation</summary>
      public const string RCadCreate = @"SOLRADEXCreate";
      /// <summary>SOLRADEX Modify operation</summary>
      public const string RCadModify = @"SOLRADEXModify";
      /// <summary>SOLRADEX Modify connector operation</summary>
      public const string RCadMcopy = @"SOLRADEXMcopy";
      /// <summary>SOLRADEX update operation</summary>
      public const string RCadUpdate = @"SOLRADEXUpdate";
      /// <summary>SOLRADEX generate operation</summary>
      public const string RCadGenerate = @"SOLRADEXGenerate";
      /// <summary>SOLRADEX formwork operation</summary>
      public const string RCadFormwork = @"SOLRADEXFormwork";
      /// <summary>SOLRADEX creation 3d operation</summary>
      public const string RCadCreate3d = @"SOLRADEXCreate3d";
      /// <summary>SOLRADEX creation 3d shape operation</summary>
      public const string RCadCreate3dShape = @"SOLRADEXCreate3dShape";
      /// <summary>SOLRADEX creation shape operation</summary>
      public const string RCadCreateShape = @"SOLRADEXCreateShape";


      /// <summary>UserInterface</summary>
      public const string QueryUserInterface = @"UserInterface";
      /// <summary>API Interface</summary>
      public const string QueryAPIInterface = @"APIInterface";
    } // RunContext


    /// <summary>Regional settings data keys</summary>
    public struct RegionalSettings
    {
      /// <summary>Command description to display</summary>
      public const string Data_CommandDescription = @"CommandDescription";
      /// <summary>Command image to display</summary>
      public const string Data_CommandImage = @"CommandImage";
    }


    ///<summary>Unit data Id</summary>
    public const string ENG_UnitDataId = @"Id";
    ///<summary>Unit data Id of interface</summary>
    public const string ENG_UnitDataIdInterface = @"IdInterface";
    ///<summary>Unit data</summary>
    public const string ENG_UnitData = @"Data";
    ///<summary>Unit data suffix</summary>
    public const string ENG_UnitDataSuffix = @"Suffix";
    ///<summary>Units</summary>
    public const string ENG_Units = @"Units";
    ///<summary>Interface units</summary>
    public const string ENG_InterfaceUnits = @"InterfaceUnits";

    /// <summary>
    /// Version number
    /// </summary>
    public static string ENG_DedicatedCompatibileVersionName
    {
      // Forwards to REXVersionControl, so it re-reads configuration on each access and is not a
      // compile-time constant.
      get
      {
        return REXVersionControl.ENG_DedicatedCompatibileVersionName;
      }
    }

    /// <summary>
    /// Version number
    /// </summary>
    public static string ENG_DedicatedVersionName
    {
      get
      {
        return REXVersionControl.ENG_DedicatedVersionName;
      }
    }

    /// <summary> 
    /// Return Dedicated Civil3D ProgId
    /// </summary>
    public static string REX_Civil3DProgIdApp
    {
      get
      {
        Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
        // An empty configured ProgId falls back to the fixed default ProgId below.
        if (String.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId))
        {
          return "AeccXUiLand.AeccApplication.8.0";
        }
        return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId;
      }
    }

    /// <summary> 
    /// Return Dedicated RCAD Version Name
    /// </summary>
    public static string REX_RCadConnection
    {
      get
      {
        // Forwards to REXVersionControl, which falls back to "RCad2" when nothing is configured.
        return REXVersionControl.REX_RCadConnection;
      }
    }

  } // REXConst

#endregion // REXConst
}
