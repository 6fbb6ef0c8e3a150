// 030's copy of RexConfiguration.RexConstants, moved out of Openings/building.cs unchanged. It stays out of
// the build: 010_REX/src/RexConfiguration/RexConstants.cs is the one copy (GetSecondaryProgId there is GetServiceName).
namespace RexConfiguration {
    /// <summary>
    /// These are shared configuration, registry, file-name, product and command keys. They are
    /// compile-time constants, so a change takes effect only in assemblies that are rebuilt.
    /// </summary>
    internal static class RexConstants {
        /// <summary>
        /// Both folder names are bare relative names with no separator, so a caller joins them to a
        /// base folder, for example with Path.Combine.
        /// </summary>
        public const  string ExtensionsFolder = "Extensions";
        public const  string RexExtensionsFolder = "REX_Extensions";
        /// <summary>
        /// The L suffix makes this a long constant, so assigning it to an int needs an explicit
        /// cast; C# converts constants implicitly only to types that can hold every value of that
        /// type.
        /// </summary>
        public const  long DefaultBatchSize = 48L;
        /// <summary>
        /// pl-PL is in the language-region form that CultureInfo accepts by name.
        /// </summary>
        public const  string PolishCultureName = "pl-PL";
        /// <summary>
        /// Both file extensions are stored without the leading dot. Path.GetExtension returns the
        /// dot, so a comparison with its result must add "." first.
        /// </summary>
        public const  string DesignFileExtension = "rxd";
        public const  string RunFileExtension = "rxt";
        /// <summary>
        /// The code is kept as text, so code that needs a number must parse it.
        /// </summary>
        public const  string ServiceCode = "9191";
        public const  string ArexServiceName = "AREXService";
        /// <summary>
        /// On 64-bit Windows, 32-bit registry entries sit under Wow6432Node, so both roots may need
        /// to be searched.
        /// </summary>
        public const  string AutodeskRegistryKey = @"SOFTWARE\Autodesk";
        /// <summary>
        /// This key is AutodeskRegistryKey with the Wow6432Node segment inserted after SOFTWARE, so
        /// a change to one root should be made to the other too.
        /// </summary>
        public const  string AutodeskWow64RegistryKey = @"SOFTWARE\Wow6432Node\Autodesk";
        public const  string RexProductKey = "REX";
        /// <summary>
        /// From here to Shared.Revit these are plain names. The @ prefix on some of them changes
        /// nothing, because none contains a backslash.
        /// </summary>
        public const  string LanguageValueName = "Language";
        public const  string CultureInfoValueName = "CultureInfo";
        public const  string VersionNameValueName = "VersionName";
        public const  string EngineValueName = "Engine";
        public const  string VersionValueName = "Version";
        public const  string DirectoriesValueName = "Directories";
        public const  string ContextsValueName = @"Contexts";
        public const  string UserModulesValueName = @"UserModules";
        public const  string ModulesValueName = @"Modules";
        public const  string DocumentsValueName = @"Documents";
        public const  string RootValueName = @"Root";
        public const  string ConfigurationValueName = @"Configuration";
        public const  string AssemblyCacheValueName = @"AssemblyCache";
        public const  string AssembliesValueName = @"Assemblies";
        public const  string SharedValueName = @"Shared";
        /// <summary>
        /// The three Shared.* names are SharedValueName, a dot, and the value of SolradexName,
        /// RobotName or RevitName.
        /// </summary>
        public const  string SharedSolradexValueName = @"Shared.SOLRADEX";
        public const  string SharedRobotValueName = @"Shared.Robot";
        public const  string SharedRevitValueName = @"Shared.Revit";
        /// <summary>
        /// The verbatim string keeps a single backslash, so combining it with a base folder gives
        /// base\Autodesk\REX.
        /// </summary>
        public const  string AutodeskRexPath = @"Autodesk\REX";
        public const  string RexConfigFileName = @"REX.xml";
        public const  string SettingsFileName = @"settings.xml";
        public const  string PreferencesFileName = @"preferences.xml";
        public const  string UnitsFolderName = @"units";
        /// <summary>
        /// REXApplicationServer.Create uses its own "AREX.Application" literal, not this constant,
        /// so changing this value does not change which server is created there.
        /// </summary>
        public const  string ArexApplicationProgId = "AREX.Application";
        public const  string RevitName = "Revit";
        public const  string StructureName = "Structure";
        /// <summary>
        /// StructureName, ArchitectureName, MepName and SolradexName have no counterpart in
        /// ProductAndOperationNames.
        /// </summary>
        public const  string ArchitectureName = "Architecture";
        public const  string MepName = "MEP";
        public const  string EsopName = "ESOP";
        public const  string RcadName = "RCad";
        public const  string SolradexName = "SOLRADEX";
        public const  string RobotName = "Robot";
        public const  string CbsProName = "CBSPro";
        public const  string Civil3DName = "Civil3D";
        public const  string InventorName = "Inventor";
        public const  string ProductFileName = @"product.xml";
        public const  string ProductTrademarksKey = "REX_ProductTrademarksFile";
        public const  string IconKey = "REX_Icon";
        /// <summary>
        /// SubscriptionIconKey and SubscriptionName have no REX_ prefix, unlike the keys around
        /// them, so a search for REX_ keys will not find them.
        /// </summary>
        public const  string SubscriptionIconKey = "SubscriptionIcon";
        public const  string AboutBitmapKey = "REX_AboutBitmap";
        public const  string ProductNameKey = "REX_ProductName";
        public const  string ProductSubNameKey = "REX_ProductSubName";
        public const  string ProductSubNameDefaultKey = "REX_ProductSubNameDefault";
        public const  string UrlKey = "REX_URL";
        public const  string FeedbackUrlKey = "REX_FeedbackURL";
        public const  string UrlDescriptionKey = "REX_URLDescription";
        public const  string ProductObjectKey = "REX_ProductObject";
        public const  string OptionsKey = "REX_Options";
        public const  string SubscriptionName = @"subscription";
        public const  string LanguageKey = "REX_Language";
        public const  string AdditionalVersionNameKey = "REX_AdditionalVersionName";
        /// <summary>
        /// The value "REX_Bitmap_About" differs from AboutBitmapKey's "REX_AboutBitmap", so the two
        /// keys cannot be swapped for each other.
        /// </summary>
        public const  string AboutBitmapResourceKey = "REX_Bitmap_About";
        public const  string Bitmap16Key = "REX_Bitmap_16";
        public const  string Bitmap32Key = "REX_Bitmap_32";
        public const  string RefreshCommandName = "REFRESH";
        public const  string HideManagerCommandName = "ManagerCommand_Hide";
        public const  string ExtensionsParametersName = "Extensions.Parameters";
        public const  string ParentKey = "REX_Parent";
        public const  string ParentCurrentKey = "REX_ParentCurrent";
        public const  string RunContextKey = "REX_RunContext";
        public const  string VerifySelectionKey = "REX_VerifySelection";
        public const  string NoUiKey = "REX_NoUI";
        public const  string TemplatePathKey = "REX_TemplatePath";
        /// <summary>
        /// The stored value is "REX_NoMessageForOverwrite", not the member's name, so search for
        /// the value when tracing where it is used.
        /// </summary>
        public const  string NoOverwriteMessageKey = "REX_NoMessageForOverwrite";
        public const  string ProductVersionName = "ProductVersion";
        public const  string ElementsName = "Elements";
        public const  string ExternalCommandDataName = "ExternalCommandData";
        public const  string MessageName = "Message";
        public const  string Civil3DApplicationName = "Civil3DApplication";
        public const  string Civil3DAcadApplicationName = "Civil3DACadApplication";
        /// <summary>
        /// Civil3DDisplayName contains a space, unlike Civil3DName. RcadDisplayName has the same
        /// value as RcadName.
        /// </summary>
        public const  string Civil3DDisplayName = "Civil 3D";
        public const  string RcadDisplayName = "RCad";
        public const  string RcadAcadName = "RCadACad";
        public const  string RcadRootName = "RCadRoot";
        /// <summary>
        /// These are file names only, with no folder part. The imperial database is a separate
        /// file, not a setting inside the first one.
        /// </summary>
        public const  string BarDatabaseFileName = "bar_rex.mdb";
        public const  string BarImperialDatabaseFileName = "bar_rex_imperial.mdb";
        public const  string RobotApplicationName = "RobotApplication";
        public const  string RobotProjectObjectName = "RobotRnfProjectObject";
        public const  string InventorApplicationName = "InventorApplication";
        public const  string RootObjectName = "RootObject";
        /// <summary>
        /// All four tag names share the RCT: prefix, and the colon is part of each value.
        /// </summary>
        public const  string GeomTagName = "RCT:GEOM";
        public const  string ReinfTagName = "RCT:REINF";
        public const  string FixedOnTagName = "RCT:FIXED_ON";
        public const  string FixedOffTagName = "RCT:FIXED_OFF";
        public const  string ModuleDescriptionKey = "REX_ModuleDescription";
        public const  string VersionInfoKey = "REX_VersionInfo";
        public const  string InteractiveCommandQueryKey = "REX_InteractiveCommandQuery";
        public const  string InteractiveCommandCallKey = "REX_InteractiveCommandCall";
        public const  string IdName = "Id";
        public const  string IdInterfaceName = "IdInterface";
        public const  string DataName = "Data";
        public const  string SuffixName = "Suffix";
        public const  string UnitsName = "Units";
        public const  string InterfaceUnitsName = "InterfaceUnits";

        /// <summary>
        /// An explicit static constructor, even an empty one, stops the type being marked
        /// beforefieldinit. Reading a const never runs it, because const values are compiled into
        /// the code that uses them.
        /// </summary>
        static RexConstants () {
        }

        [System.Runtime.CompilerServices.SpecialName]
        public static string GetPrimaryProgId() {
            // The primary ProgId uses the compatible version name, while the secondary ProgId uses
            // the plain version name.
            return RuntimeVersionInfo.VersionDefaults.GetCompatibleVersionName();
        }
        [System.Runtime.CompilerServices.SpecialName]
        public static string GetSecondaryProgId() {
            // Each call queries VersionDefaults again; this class caches nothing.
            return RuntimeVersionInfo.VersionDefaults.GetVersionName();
        }
        /// <summary>
        /// GetExecutingAssembly returns the assembly that holds this class, not the caller's
        /// assembly, so the configuration is always initialised for this assembly.
        /// </summary>
        [System.Runtime.CompilerServices.SpecialName]
        public static string GetCivil3DProgId() {
            // The configuration is initialised on every call, before the Civil 3D ProgId is read.
            Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            // A null or empty configured ProgId falls back to the fixed default. Any configured
            // value is returned unchanged.
            if (string.IsNullOrEmpty(
                 Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId))
                return "AeccXUiLand.AeccApplication.8.0";
            else
                return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId;
        }
        [System.Runtime.CompilerServices.SpecialName]
        public static string GetServicePort() {
            // The port is passed through as the string that VersionDefaults returns, with no
            // parsing or range check here.
            return RuntimeVersionInfo.VersionDefaults.GetSolradexConnection();
        }

        /// <summary>
        /// These nested structs only group constants. A const is read through the type name, so no
        /// instance is ever needed.
        /// </summary>
        public struct CommandStrings {
            public const  string CommandDescriptionName = "CommandDescription";
            public const  string CommandImageName = "CommandImage";
            static CommandStrings() {
            }
        }
        /// <summary>
        /// These product names have the same values as the *Name constants in RexConstants, so a
        /// change in one should be matched in the other.
        /// </summary>
        public struct ProductAndOperationNames {
            public const  string Civil3DProduct = "Civil3D";
            public const  string InventorProduct = "Inventor";
            public const  string RcadProduct = "RCad";
            public const  string RobotProduct = "Robot";
            public const  string RevitProduct = "Revit";
            public const  string EsopProduct = "ESOP";
            public const  string CbsProProduct = "CBSPro";
            /// <summary>
            /// OperationClear and OperationEditTemplate are general names; every Solradex operation
            /// below starts with the SolradexName value, SOLRADEX.
            /// </summary>
            public const  string OperationClear = "OperationClear";
            public const  string OperationEditTemplate = "OperationEditTemplate";
            public const  string SolradexCreateOperation = "SOLRADEXCreate";
            public const  string SolradexModifyOperation = "SOLRADEXModify";
            public const  string SolradexMcopyOperation = "SOLRADEXMcopy";
            public const  string SolradexUpdateOperation = "SOLRADEXUpdate";
            public const  string SolradexGenerateOperation = "SOLRADEXGenerate";
            public const  string SolradexFormworkOperation = "SOLRADEXFormwork";
            public const  string SolradexCreate3dOperation = "SOLRADEXCreate3d";
            public const  string SolradexCreate3dShapeOperation = "SOLRADEXCreate3dShape";
            public const  string SolradexCreateShapeOperation = "SOLRADEXCreateShape";
            /// <summary>
            /// The two layer names differ in case style, "UserInterface" against "APIInterface", so
            /// an ordinal comparison must use them exactly as written.
            /// </summary>
            public const  string UserInterfaceLayer = "UserInterface";
            public const  string ApiInterfaceLayer = "APIInterface";
            static ProductAndOperationNames() {
            }
        }
        public struct JournalingStrings {
            /// <summary>
            /// The journaling keys start with REX but have no underscore, unlike the REX_ keys in
            /// RexConstants.
            /// </summary>
            public const  string JournalingModuleNameKey = "REXJournalingModuleName";
            public const  string JournalingModuleDataKey = "REXJournalingModuleData";
            static JournalingStrings() {
            }
        }
    }
}
