/*
 * Holds the fixed names used when reading settings and talking to host programs: configuration and
 * registry keys, file names, host product names, parameter keys with the REX_ prefix, and command
 * names. Four static methods add values that are read at call time rather than compiled in. Three
 * of them return strings from App.Config.ExtensionsConfig, and the fourth returns the Civil3D
 * ProgId from the REX configuration. The nested structs only group further constants, for
 * journaling, commands and command resources, and hold no state.
 */
namespace RexConfiguration
{
    using System.Reflection;

    /// <summary>
    /// All members here are const. The C# compiler copies a const value into each assembly that
    /// uses it, so an edited value only reaches assemblies that are rebuilt against this one.
    /// </summary>
    internal static class RexConstants
    {
        public const string ExtensionsKey = "Extensions";
        public const string RexExtensionsKey = "REX_Extensions";
        public const long SizeLimit = 48L;
        public const string PolishCultureName = "pl-PL";
        public const string RxdExtension = "rxd";
        public const string RxtExtension = "rxt";
        /// <summary>
        /// GetPortNumber does not read this constant; it returns the configured Solradex
        /// connection. Changing this value therefore leaves that method's result unchanged.
        /// </summary>
        public const string PortNumber = "9191";
        public const string ArexServiceName = "AREXService";
        /// <summary>
        /// The doubled backslashes are C# escapes, so the runtime string is SOFTWARE\Autodesk with
        /// one backslash.
        /// </summary>
        public const string AutodeskRegistryKey = "SOFTWARE\\Autodesk";
        /// <summary>
        /// Wow6432Node is the registry branch that 64-bit Windows shows to 32-bit processes. Code
        /// that must find entries written by either kind of process has both this path and the one
        /// above to look under.
        /// </summary>
        public const string AutodeskWow64RegistryKey = "SOFTWARE\\Wow6432Node\\Autodesk";
        public const string RexKey = "REX";
        public const string LanguageKey = "Language";
        public const string CultureInfoKey = "CultureInfo";
        public const string VersionNameKey = "VersionName";
        public const string EngineKey = "Engine";
        public const string VersionKey = "Version";
        public const string DirectoriesKey = "Directories";
        public const string ContextsKey = "Contexts";
        public const string UserModulesKey = "UserModules";
        public const string ModulesKey = "Modules";
        public const string DocumentsKey = "Documents";
        public const string RootKey = "Root";
        public const string ConfigurationKey = "Configuration";
        public const string AssemblyCacheKey = "AssemblyCache";
        public const string AssembliesKey = "Assemblies";
        public const string SharedKey = "Shared";
        /// <summary>
        /// These dotted names are SharedKey followed by a product name. They are written out in
        /// full, so renaming SharedKey or a product name does not change them.
        /// </summary>
        public const string SharedSolradexKey = "Shared.SOLRADEX";
        public const string SharedRobotKey = "Shared.Robot";
        public const string SharedRevitKey = "Shared.Revit";
        /// <summary>
        /// This is a relative path with an escaped backslash. It has no drive or root, so a caller
        /// has to join it to a base folder.
        /// </summary>
        public const string AutodeskRexPath = "Autodesk\\REX";
        public const string RexXmlFile = "REX.xml";
        public const string SettingsFile = "settings.xml";
        public const string PreferencesFile = "preferences.xml";
        public const string UnitsKey = "units";
        public const string ArexApplicationId = "AREX.Application";
        public const string RevitName = "Revit";
        public const string StructureName = "Structure";
        public const string ArchitectureName = "Architecture";
        public const string MepName = "MEP";
        public const string EsopName = "ESOP";
        public const string RCadName = "RCad";
        public const string SolradexName = "SOLRADEX";
        public const string RobotName = "Robot";
        public const string CbsProName = "CBSPro";
        public const string Civil3DName = "Civil3D";
        public const string InventorName = "Inventor";
        public const string ProductFile = "product.xml";
        /// <summary>
        /// The REX_ prefixed keys from here on name product and run parameters. They are kept apart
        /// from the short section names above, such as Language and Version, which carry no prefix.
        /// </summary>
        public const string ProductTrademarksFileKey = "REX_ProductTrademarksFile";
        public const string IconKey = "REX_Icon";
        public const string SubscriptionIconKey = "SubscriptionIcon";
        public const string AboutBitmapKey = "REX_AboutBitmap";
        public const string ProductNameKey = "REX_ProductName";
        public const string ProductSubNameKey = "REX_ProductSubName";
        public const string ProductSubNameDefaultKey = "REX_ProductSubNameDefault";
        public const string UrlKey = "REX_URL";
        public const string FeedbackUrlKey = "REX_FeedbackURL";
        public const string UrlDescriptionKey = "REX_URLDescription";
        public const string ProductObjectKey = "REX_ProductObject";
        public const string OptionsKey = "REX_Options";
        public const string SubscriptionName = "subscription";
        public const string LanguageParamKey = "REX_Language";
        public const string AdditionalVersionNameKey = "REX_AdditionalVersionName";
        public const string AboutBitmapParamKey = "REX_Bitmap_About";
        public const string Bitmap16Key = "REX_Bitmap_16";
        public const string Bitmap32Key = "REX_Bitmap_32";
        public const string RefreshCommand = "REFRESH";
        public const string ManagerHideCommand = "ManagerCommand_Hide";
        public const string ExtensionsParametersKey = "Extensions.Parameters";
        public const string ParentKey = "REX_Parent";
        public const string ParentCurrentKey = "REX_ParentCurrent";
        public const string RunContextKey = "REX_RunContext";
        public const string VerifySelectionKey = "REX_VerifySelection";
        public const string NoUiKey = "REX_NoUI";
        public const string TemplatePathKey = "REX_TemplatePath";
        public const string NoOverwriteMessageKey = "REX_NoMessageForOverwrite";
        public const string ProductVersionKey = "ProductVersion";
        public const string ElementsKey = "Elements";
        public const string ExternalCommandDataKey = "ExternalCommandData";
        public const string MessageKey = "Message";
        public const string Civil3DApplicationKey = "Civil3DApplication";
        public const string Civil3DAcadApplicationKey = "Civil3DACadApplication";
        public const string Civil3DDisplayName = "Civil 3D";
        public const string RCadLabel = "RCad";
        public const string RCadAcadKey = "RCadACad";
        public const string RCadRootKey = "RCadRoot";
        /// <summary>
        /// There are two bar database file names, one of them imperial. Code that chooses between
        /// them has to pick one of these two names; nothing here selects one.
        /// </summary>
        public const string BarDatabaseFile = "bar_rex.mdb";
        public const string BarImperialDatabaseFile = "bar_rex_imperial.mdb";
        public const string RobotApplicationKey = "RobotApplication";
        public const string RobotProjectObjectKey = "RobotRnfProjectObject";
        public const string InventorApplicationKey = "InventorApplication";
        public const string RootObjectKey = "RootObject";
        /// <summary>
        /// The RCT: keys use a colon separator, unlike the dotted and underscored keys elsewhere.
        /// Any lookup has to match them exactly as written.
        /// </summary>
        public const string RctGeomKey = "RCT:GEOM";
        public const string RctReinfKey = "RCT:REINF";
        public const string RctFixedOnKey = "RCT:FIXED_ON";
        public const string RctFixedOffKey = "RCT:FIXED_OFF";
        public const string ModuleDescriptionKey = "REX_ModuleDescription";
        public const string VersionInfoKey = "REX_VersionInfo";
        public const string InteractiveCommandQueryKey = "REX_InteractiveCommandQuery";
        public const string InteractiveCommandCallKey = "REX_InteractiveCommandCall";
        public const string IdKey = "Id";
        public const string IdInterfaceKey = "IdInterface";
        public const string DataKey = "Data";
        public const string SuffixKey = "Suffix";
        public const string UnitsNameKey = "Units";
        public const string InterfaceUnitsKey = "InterfaceUnits";

        /// <summary>
        /// The product key is the compatible version reported by the extensions configuration. The
        /// value is fetched again on each call, and nothing is stored in this class.
        /// </summary>
        public static string GetProductKey()
        {
            return App.Config.ExtensionsConfig.GetCompatibleVersion();
        }

        /// <summary>
        /// This returns the configured version name. It does not return the ArexServiceName
        /// constant, so the two may differ.
        /// </summary>
        public static string GetServiceName()
        {
            return App.Config.ExtensionsConfig.GetVersionName();
        }

        /// <summary>
        /// REXConfiguration.Initialize runs on every call and is given the executing assembly,
        /// which is the one containing this class. Repeated calls therefore repeat the
        /// initialisation before ProgId is read.
        /// </summary>
        public static string GetCivil3DProgId()
        {
            // The configuration is initialised before ProgId is read. When ProgId is null or
            // empty, a fixed ProgId is returned instead.
            Autodesk.REX.Common.REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            // string.IsNullOrEmpty treats a configured ProgId of "" the same as null. Either one
            // leads to the fixed fallback string.
            if (string.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId))
            {
                return "AeccXUiLand.AeccApplication.8.0";
            }
            else
            {
                // ProgId is read a second time after the check rather than being held in a local
                // variable.
                return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId;
            }
        }

        /// <summary>
        /// The configured Solradex connection is returned as a string. The PortNumber constant
        /// plays no part in this result.
        /// </summary>
        public static string GetPortNumber()
        {
            return App.Config.ExtensionsConfig.GetSolradexConnection();
        }

        /// <summary>
        /// These structs are used only as containers for constants. They have no instance fields,
        /// so creating one carries no data.
        /// </summary>
        public struct JournalingNames
        {
            /// <summary>
            /// The two journaling keys pair up: one names the module and the other carries that
            /// module's data.
            /// </summary>
            public const string ModuleNameKey = "REXJournalingModuleName";
            public const string ModuleDataKey = "REXJournalingModuleData";
        }

        public struct CommandNames
        {
            /// <summary>
            /// The first seven command names have the same values as the product name constants
            /// above, such as RevitName and CBSPro. They are separate constants, so editing one set
            /// does not change the other.
            /// </summary>
            public const string Civil3DCommand = "Civil3D";
            public const string InventorCommand = "Inventor";
            public const string RCadCommand = "RCad";
            public const string RobotCommand = "Robot";
            public const string RevitCommand = "Revit";
            public const string EsopCommand = "ESOP";
            public const string CbsProCommand = "CBSPro";
            public const string OperationClearCommand = "OperationClear";
            public const string OperationEditTemplateCommand = "OperationEditTemplate";
            /// <summary>
            /// Every Solradex command starts with the text of SolradexName followed by the
            /// operation, for example SOLRADEXCreate3dShape. Any code that matches by prefix
            /// depends on this.
            /// </summary>
            public const string SolradexCreateCommand = "SOLRADEXCreate";
            public const string SolradexModifyCommand = "SOLRADEXModify";
            public const string SolradexMcopyCommand = "SOLRADEXMcopy";
            public const string SolradexUpdateCommand = "SOLRADEXUpdate";
            public const string SolradexGenerateCommand = "SOLRADEXGenerate";
            public const string SolradexFormworkCommand = "SOLRADEXFormwork";
            public const string SolradexCreate3dCommand = "SOLRADEXCreate3d";
            public const string SolradexCreate3dShapeCommand = "SOLRADEXCreate3dShape";
            public const string SolradexCreateShapeCommand = "SOLRADEXCreateShape";
            public const string UserInterfaceCommand = "UserInterface";
            public const string ApiInterfaceCommand = "APIInterface";
        }

        public struct CommandResourceKeys
        {
            /// <summary>
            /// These resource keys name a command's description and its image entries.
            /// </summary>
            public const string CommandDescriptionKey = "CommandDescription";
            public const string CommandImageKey = "CommandImage";
        }
    }
}
