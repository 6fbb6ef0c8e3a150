/*
 * Connects a Robot model to a reference model and gathers the constants, resource and culture
 * caches, section lookup and column building that this needs. ModelLoader reads the project and
 * structure from the Robot application once. It creates one family converter and shares it with
 * the material, section and level helpers, and all of them report into the same error status.
 * Synchronize hands these shared objects to a new RefModelBuilder. FamilyInstanceFactory turns a
 * Robot bar into a RefColumn only when its two nodes line up vertically. ResourceManagerHolder and
 * CultureHelper keep process-wide static state, so whichever call loads first decides what later
 * callers get until a reload happens.
 */
using Versioning;
using App.SectionLoading;
using MaterialConversion;
using ReferenceLevels;
using RefModelBuilding;
using Autodesk.Common;
using REX.ModelSynch;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rsa.Main;
using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using RobotOM;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace App.Synchronization
{
	/// <summary>
	/// Each helper built in the constructor gets the same errorStatus instance. An error recorded
	/// by the material, section or level code therefore shows up in one place.
	/// </summary>
	internal class ModelLoader
	{
		private readonly RsaErrorStatus errorStatus;

		private readonly ReferenceModel refModel;

		private readonly RobotApplication application;

		private readonly RobotProject project;

		private readonly RobotStructure structure;

		private readonly REXFamilyConverter familyConverter;

		private readonly MaterialResolver materialResolver;

		private readonly SectionHelper sectionHelper;

		private readonly ReferenceLevelProvider levelProvider;

		/// <summary>
		/// The ref parameters are only read, never reassigned. Project and structure are taken from
		/// the application here, so a later change of application.Project is not seen by this
		/// loader.
		/// </summary>
		public ModelLoader(ref RsaErrorStatus A_ES, ref RobotApplication A_RobotApp, ref ReferenceModel A_RefModel)
		{
			errorStatus = A_ES;
			application = A_RobotApp;
			refModel = A_RefModel;
			project = application.Project;
			structure = project.Structure;
			familyConverter = new REXFamilyConverter();
			// DatabaseAccess is set before the converter is passed to the two helpers below. They
			// share this one instance, so both see the Beam setting.
			familyConverter.Settings.DatabaseAccess = EDBAccess.Beam;
			// materialResolver and sectionHelper hold this same converter, so closing it through
			// CloseConverter affects both of them.
			materialResolver = new MaterialResolver(errorStatus, familyConverter);
			sectionHelper = new SectionHelper(errorStatus, familyConverter);
			levelProvider = new ReferenceLevelProvider(errorStatus);
		}

		internal bool Synchronize(ISynchronizationProgress A_Prog)
		{
			// A new builder is made on every call, so no builder state carries over between
			// synchronizations. Each builder still gets the same helper instances and error
			// status.
			RefModelBuilder builder = new RefModelBuilder(errorStatus, application, project, structure, refModel, materialResolver, sectionHelper, levelProvider);
			return builder.ImportModel(A_Prog);
		}

		/// <summary>
		/// Returns true whenever Close returns without throwing. An exception from Close reaches
		/// the caller instead of becoming false.
		/// </summary>
		public bool CloseConverter()
		{
			bool ret = true;
			familyConverter.Close();
			return ret;
		}

		/// <summary>
		/// Adds the default levels to refModel in list order and always returns true. Nothing here
		/// checks for levels already added, so a second call adds them again.
		/// </summary>
		public bool LoadLevels()
		{
			List<RefLevel> lst = levelProvider.CreateDefaultLevels();
			foreach (RefLevel il in lst)
			{
				refModel.Add(il);
			}
			return true;
		}
	}
}

namespace App.Constants
{
	/// <summary>
	/// Holds only compile-time constants and small static lookups. The nested structs act just as
	/// name groups for their const members, so nothing needs to be instantiated to read them.
	/// </summary>
	internal static class AssemblySearchPaths
	{
		public struct JournalingKeys
		{
			public const string JournalingModuleNameKey = "REXJournalingModuleName";

			public const string JournalingModuleDataKey = "REXJournalingModuleData";
		}

		public struct ProductNameCatalog
		{
			public const string Civil3DProduct = "Civil3D";

			public const string InventorProduct = "Inventor";

			public const string RCadProduct = "RCad";

			public const string RobotProduct = "Robot";

			public const string RevitProduct = "Revit";

			public const string EsopProduct = "ESOP";

			public const string CbsProProduct = "CBSPro";

			public const string OperationClear = "OperationClear";

			public const string OperationEditTemplate = "OperationEditTemplate";

			public const string SolradexCreate = "SOLRADEXCreate";

			public const string SolradexModify = "SOLRADEXModify";

			public const string SolradexMcopy = "SOLRADEXMcopy";

			public const string SolradexUpdate = "SOLRADEXUpdate";

			public const string SolradexGenerate = "SOLRADEXGenerate";

			public const string SolradexFormwork = "SOLRADEXFormwork";

			public const string SolradexCreate3d = "SOLRADEXCreate3d";

			public const string SolradexCreate3dShape = "SOLRADEXCreate3dShape";

			public const string SolradexCreateShape = "SOLRADEXCreateShape";

			public const string UserInterfaceOperation = "UserInterface";

			public const string ApiInterfaceOperation = "APIInterface";
		}

		public struct CommandInfoKeys
		{
			public const string CommandDescriptionKey = "CommandDescription";

			public const string CommandImageKey = "CommandImage";
		}

		public const string ExtensionsFolder = "Extensions";

		public const string ExtensionsKey = "REX_Extensions";

		public const long BuildNumber = 48L;

		public const string PolishCultureName = "pl-PL";

		public const string DataExtension = "rxd";

		public const string TemplateExtension = "rxt";

		public const string ServicePort = "9191";

		public const string ServiceName = "AREXService";

		/// <summary>
		/// The doubled backslashes are C# escapes, so the runtime string contains a single
		/// separator. The Wow6432Node form is the 32-bit registry view on 64-bit Windows.
		/// </summary>
		public const string AutodeskRegistryPath = "SOFTWARE\\Autodesk";

		public const string AutodeskWow64RegistryPath = "SOFTWARE\\Wow6432Node\\Autodesk";

		public const string ProductKey = "REX";

		public const string LanguageValueName = "Language";

		public const string CultureInfoValueName = "CultureInfo";

		public const string VersionNameValueName = "VersionName";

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

		public const string SharedSolradexKey = "Shared.SOLRADEX";

		public const string SharedRobotKey = "Shared.Robot";

		public const string SharedRevitKey = "Shared.Revit";

		public const string AutodeskRexPath = "Autodesk\\REX";

		public const string RexConfigFileName = "REX.xml";

		public const string SettingsFileName = "settings.xml";

		public const string PreferencesFileName = "preferences.xml";

		public const string UnitsFolderKey = "units";

		public const string ApplicationProgId = "AREX.Application";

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

		public const string ProductFileName = "product.xml";

		public const string TrademarksFileKey = "REX_ProductTrademarksFile";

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

		public const string SubscriptionKey = "subscription";

		public const string LanguageKey = "REX_Language";

		public const string AdditionalVersionNameKey = "REX_AdditionalVersionName";

		public const string BitmapAboutKey = "REX_Bitmap_About";

		public const string Bitmap16Key = "REX_Bitmap_16";

		public const string Bitmap32Key = "REX_Bitmap_32";

		public const string RefreshCommandName = "REFRESH";

		public const string ManagerHideCommandName = "ManagerCommand_Hide";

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

		public const string Civil3DACadApplicationKey = "Civil3DACadApplication";

		public const string Civil3DDisplayName = "Civil 3D";

		public const string RCadKey = "RCad";

		public const string RCadACadKey = "RCadACad";

		public const string RCadRootKey = "RCadRoot";

		public const string BarDatabaseFileName = "bar_rex.mdb";

		public const string BarImperialDatabaseFileName = "bar_rex_imperial.mdb";

		public const string RobotApplicationKey = "RobotApplication";

		public const string RobotProjectObjectKey = "RobotRnfProjectObject";

		public const string InventorApplicationKey = "InventorApplication";

		public const string RootObjectKey = "RootObject";

		public const string RctGeomKey = "RCT:GEOM";

		public const string RctReinforcementKey = "RCT:REINF";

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

		public const string UnitsKey = "Units";

		public const string InterfaceUnitsKey = "InterfaceUnits";

		/// <summary>
		/// Returns the compatible version name from ProductVersionInfo, not the ProgID that
		/// GetCivil3DProgId builds.
		/// </summary>
		public static string GetCivil3DProgIdAlias()
		{
			return ProductVersionInfo.GetCompatibleVersionName();
		}

		public static string GetServiceIdentifier()
		{
			return ProductVersionInfo.GetVersionName();
		}

		public static string GetCivil3DProgId()
		{
			// Configuration is initialized from the executing assembly on every call, before
			// ProgId is read. When ProgId is null or empty, the fixed literal below is returned
			// instead.
			Autodesk.REX.Common.REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
			if (string.IsNullOrEmpty(Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId))
			{
				return "AeccXUiLand.AeccApplication.8.0";
			}
			return Autodesk.REX.Common.REXConfiguration.Control.Civil3D.ProgId;
		}

		/// <summary>
		/// The port comes from ProductVersionInfo, not from the ServicePort constant declared
		/// above.
		/// </summary>
		public static string GetServicePort()
		{
			return ProductVersionInfo.GetSolradexConnection();
		}
	}
}

namespace App.ResourceLoading
{
	/// <summary>
	/// ComVisible(false) hides this class from COM clients. Its state is static, so every caller in
	/// the process shares one manager.
	/// </summary>
	[ComVisible(false)]
	internal class ResourceManagerHolder
	{
		private static Autodesk.Common.AResourcesControl.Manager manager;

		private static System.Reflection.Assembly resourceAssembly;

		public ResourceManagerHolder()
		{
		}

		public static Autodesk.Common.AResourcesControl.Manager GetResourceManager()
		{
			// Language 1 is the default here and also the value LoadResourceManager falls back to.
			return LoadResourceManager("res", 1L);
		}

		public static Autodesk.Common.AResourcesControl.Manager GetResourceManagerByLanguage(long A_lngLanguage)
		{
			return LoadResourceManager("res", A_lngLanguage);
		}

		public static Autodesk.Common.AResourcesControl.Manager LoadResourceManager(string A_strPrefix, long A_lngLanguage)
		{
			// Only the first call builds the manager; later calls return it whatever prefix or
			// language they pass. For example, GetResourceManager() followed by
			// GetResourceManagerByLanguage(5) gives back the language-1 manager both times.
			if (ReferenceEquals(manager, null))
			{
				manager = new Autodesk.Common.AResourcesControl.Manager(GetResourceAssembly(), A_lngLanguage, A_strPrefix);
				// If the requested language does not load, the manager switches to language 1 and
				// loads again. It stays cached even if that second load also fails.
				if (!manager.Loaded())
				{
					manager.Language = 1L;
					manager.Load();
				}
			}
			return manager;
		}

		/// <summary>
		/// Null means the executing assembly is used. A value set through SetResourceAssembly takes
		/// effect only if it is set before the first LoadResourceManager, because the manager is
		/// cached after that.
		/// </summary>
		public static System.Reflection.Assembly GetResourceAssembly()
		{
			if (resourceAssembly == null)
			{
				return System.Reflection.Assembly.GetExecutingAssembly();
			}
			return resourceAssembly;
		}

		public static void SetResourceAssembly(System.Reflection.Assembly value)
		{
			resourceAssembly = value;
		}
	}
}

namespace App.SectionLoading
{
	internal class SectionHelper
	{
		private readonly RsaErrorStatus errorStatus;

		private readonly REXFamilyConverter familyConverter;

		public SectionHelper(RsaErrorStatus A_ES, REXFamilyConverter A_RexFC)
		{
			errorStatus = A_ES;
			familyConverter = A_RexFC;
		}

		/// <summary>
		/// Returns null, and records UnableToGetRelevantDataFromRsa, when the bar has no section
		/// label or the label's data is null. Callers must check for null.
		/// </summary>
		internal IRobotBarSectionData GetSectionData(IRobotBar A_RSABar)
		{
			IRobotBarSectionData SectionData = null;
			if (A_RSABar.HasLabel(IRobotLabelType.I_LT_BAR_SECTION) != 0)
			{
				SectionData = (IRobotBarSectionData)A_RSABar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION).Data;
			}
			if (SectionData == null)
			{
				errorStatus.AddError(RsaErrorStatus.ErrorCodes.UnableToGetRelevantDataFromRsa);
				return null;
			}
			return SectionData;
		}

		/// <summary>
		/// Only the section name is filled into the description. Material is always Steel and
		/// category always StructConnection, whatever the bar's own material is; A_Geometry picks
		/// column or beam.
		/// </summary>
		public REXFamilyType_Section CreateSectionFamilyType(IRobotBarSectionData A_SectionData, EElementType A_Geometry)
		{
			REXSectionDBDescription sectData = new REXSectionDBDescription();
			sectData.Description.NAME = A_SectionData.Name;
			REXFamilyType_Section section = (REXFamilyType_Section)familyConverter.GetFamily(sectData, A_Geometry, EMaterial.Steel, ECategoryType.StructConnection);
			return section;
		}
	}
}

namespace App.Thresholds
{
	/// <summary>
	/// Each method returns a fixed integer. Threshold50 and Threshold50Secondary both return 50.
	/// </summary>
	internal class ThresholdValues
	{
		public static int Threshold20()
		{
			return 20;
		}

		public static int Threshold30()
		{
			return 30;
		}

		public static int Threshold40()
		{
			return 40;
		}

		public static int Threshold50()
		{
			return 50;
		}

		public static int Threshold50Secondary()
		{
			return 50;
		}

		public static int Threshold60()
		{
			return 60;
		}
	}
}

namespace App.Localization
{
	using AResourcesControl = Autodesk.Common.AResourcesControl;

	/// <summary>
	/// All fields are static, so the cached manager and the saved cultures are shared by every
	/// caller and thread. A load by id and a load by name each reset the other's cache key.
	/// </summary>
	internal class CultureHelper
	{
		private static System.Reflection.Assembly resourceAssembly;

		private static AResourcesControl.CultureManager cultureManager;

		/// <summary>
		/// -1 marks that no id-based load is current. It is set at startup and again after every
		/// load by name.
		/// </summary>
		private static long currentLanguageId = -1L;

		private static string currentCultureName = string.Empty;

		private static System.Globalization.CultureInfo defaultUiCulture = null;

		private static System.Globalization.CultureInfo defaultCulture = null;

		private static System.Globalization.CultureInfo savedUiCulture = null;

		private static System.Globalization.CultureInfo savedCulture = null;

		public CultureHelper()
		{
		}

		/// <summary>
		/// Win32 call that returns the system default locale id. It is declared as IntPtr and
		/// narrowed with ToInt32 before a CultureInfo is built from it.
		/// </summary>
		[DllImport("kernel32.dll")]
		private static extern IntPtr GetSystemDefaultLCID();

		public static System.Reflection.Assembly GetResourceAssembly()
		{
			if (resourceAssembly == null)
			{
				return System.Reflection.Assembly.GetExecutingAssembly();
			}
			return resourceAssembly;
		}

		public static void SetResourceAssembly(System.Reflection.Assembly value)
		{
			resourceAssembly = value;
		}

		public static AResourcesControl.CultureManager GetCurrentCultureManager()
		{
			return cultureManager;
		}

		public static AResourcesControl.CultureManager GetCultureManagerByLcid(long A_lngLanguage)
		{
			// Reloads whenever the id differs from the last requested one. The starting value of
			// -1 forces a load on the first real id; a load by name clears the id, so a repeated id
			// returns the manager loaded for it.
			if (A_lngLanguage != currentLanguageId)
			{
				currentLanguageId = A_lngLanguage;
				return LoadCultureManager(A_lngLanguage);
			}
			// Reached only when the id equals the cached one. The manager is null here only before
			// any load, for example a first call with -1, which matches the starting value and so
			// skips the reload branch above.
			if (ReferenceEquals(cultureManager, null))
			{
				cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), A_lngLanguage);
				if (!cultureManager.Loaded())
				{
					cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), 1L);
				}
			}
			return cultureManager;
		}

		public static AResourcesControl.CultureManager LoadCultureManager(long A_lngNewLanguage)
		{
			// Clearing the name makes the next GetCultureManagerByName call reload, even with the
			// name it used before.
			currentCultureName = string.Empty;
			cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), A_lngNewLanguage);
			if (!cultureManager.Loaded())
			{
				cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), 1L);
			}
			return cultureManager;
		}

		public static AResourcesControl.CultureManager GetCultureManagerByName(string strCurrentLanguage)
		{
			// Also reloads when the cached name differs from the thread's UI culture. For example,
			// with "pl-PL" cached while the thread's UI culture is "en-US", every call with
			// "pl-PL" builds a new manager.
			if (strCurrentLanguage != currentCultureName || currentCultureName != System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
			{
				currentCultureName = strCurrentLanguage;
				return LoadCultureManagerByName(strCurrentLanguage);
			}
			// Reached only when the argument, the cached name and the thread's UI culture name all
			// match. One case is an empty argument on a thread whose UI culture name is empty,
			// before any manager exists.
			if (ReferenceEquals(cultureManager, null))
			{
				cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), strCurrentLanguage);
				if (!cultureManager.Loaded())
				{
					// The en-US fallback is not checked for Loaded, so it is returned as it is.
					cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), "en-US");
				}
			}
			return cultureManager;
		}

		public static AResourcesControl.CultureManager LoadCultureManagerByName(string A_strNewCulturalLanguage)
		{
			// Resetting the id to -1 makes the next GetCultureManagerByLcid call with any id other
			// than -1 reload.
			currentLanguageId = -1L;
			cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), A_strNewCulturalLanguage);
			if (!cultureManager.Loaded())
			{
				cultureManager = new AResourcesControl.CultureManager(GetResourceAssembly(), "en-US");
			}
			return cultureManager;
		}

		/// <summary>
		/// There is one save slot. Two calls without a restore in between overwrite it, so a
		/// restore then returns to the culture set by the first call, not the one before it. An
		/// invalid name throws from the CultureInfo constructor after the save but before either
		/// culture is changed.
		/// </summary>
		public static void SetThreadCulture(string A_strCulture)
		{
			savedUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
			savedCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(A_strCulture);
			System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(A_strCulture);
		}

		/// <summary>
		/// Call this only after SetThreadCulture. Before that, the saved values are null and the
		/// CurrentCulture setters throw ArgumentNullException.
		/// </summary>
		public static void RestoreThreadCulture()
		{
			System.Threading.Thread.CurrentThread.CurrentUICulture = savedUiCulture;
			System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture;
		}

		/// <summary>
		/// Computed once and cached. If the system LCID cannot be turned into a CultureInfo, the
		/// thread's culture at that first call is cached instead.
		/// </summary>
		public static System.Globalization.CultureInfo GetDefaultCulture()
		{
			if (defaultCulture == null)
			{
				try
				{
					defaultCulture = new System.Globalization.CultureInfo(GetSystemDefaultLCID().ToInt32());
				}
				catch (Exception)
				{
					defaultCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
				}
			}
			return defaultCulture;
		}

		/// <summary>
		/// Kept in a separate cache from GetDefaultCulture. Its fallback is the thread's UI culture
		/// rather than its formatting culture.
		/// </summary>
		public static System.Globalization.CultureInfo GetDefaultUiCulture()
		{
			if (defaultUiCulture == null)
			{
				try
				{
					defaultUiCulture = new System.Globalization.CultureInfo(GetSystemDefaultLCID().ToInt32());
				}
				catch (Exception)
				{
					defaultUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
				}
			}
			return defaultUiCulture;
		}
	}
}

namespace App.ColumnSynchronization
{
	/// <summary>
	/// Builds RefColumn objects from Robot bars. It reads section data through SectionHelper,
	/// material through MaterialResolver and levels through ReferenceLevelProvider.
	/// </summary>
	internal class FamilyInstanceFactory
	{
		private readonly RsaErrorStatus errorStatus;

		private readonly RobotApplication application;

		private readonly MaterialResolver materialResolver;

		private readonly SectionHelper sectionHelper;

		private readonly ReferenceLevelProvider levelProvider;

		public FamilyInstanceFactory(RsaErrorStatus A_ES, RobotApplication A_RobotApp, MaterialResolver A_MU, SectionHelper A_SU, ReferenceLevelProvider A_TU)
		{
			errorStatus = A_ES;
			application = A_RobotApp;
			materialResolver = A_MU;
			sectionHelper = A_SU;
			levelProvider = A_TU;
		}

		/// <summary>
		/// Always returns 0, whatever column is given.
		/// </summary>
		public int GetColumnOrder(RefColumn A_Column)
		{
			return 0;
		}

		/// <summary>
		/// Returns false, leaving B_BarIsVertical false, when either node id is missing from the
		/// dictionary. The int ids widen to the dictionary's long keys.
		/// </summary>
		internal bool TryIsVertical(Dictionary<long, RefModelBuilder.NodeData> A_Nodes, int A_NodeIDStart, int A_NodeIDEnd, out bool B_BarIsVertical)
		{
			B_BarIsVertical = false;
			RefModelBuilder.NodeData stNodeStart;
			if (!A_Nodes.TryGetValue(A_NodeIDStart, out stNodeStart))
			{
				return false;
			}
			RefModelBuilder.NodeData stNodeEnd;
			if (!A_Nodes.TryGetValue(A_NodeIDEnd, out stNodeEnd))
			{
				return false;
			}
			return IsVertical(stNodeStart, stNodeEnd, out B_BarIsVertical);
		}

		/// <summary>
		/// Always returns true; only the out value varies. A bar counts as vertical when X and Y
		/// each differ by less than 0.001: (0,0,0)-(0.0005,0,3) is vertical, (0,0,0)-(0.002,0,3) is
		/// not. Z is not compared, so two coincident nodes also count as vertical.
		/// </summary>
		internal bool IsVertical(RefModelBuilder.NodeData A_NodeStart, RefModelBuilder.NodeData A_NodeEnd, out bool B_BarIsVertical)
		{
			B_BarIsVertical = false;
			if (Math.Abs(A_NodeStart.X - A_NodeEnd.X) < 0.001 && Math.Abs(A_NodeStart.Y - A_NodeEnd.Y) < 0.001)
			{
				B_BarIsVertical = true;
			}
			return true;
		}

		/// <summary>
		/// When the section lookup fails, an error is already recorded and CreateFamilyInstance
		/// returns null. The bar's UniqueId becomes the column's id.
		/// </summary>
		internal RefFamilyInstance CreateFromBar(Dictionary<long, RefModelBuilder.NodeData> A_Nodes, List<RefLevel> A_Levels, IRobotBar A_RSABar)
		{
			IRobotBarSectionData sectData = sectionHelper.GetSectionData(A_RSABar);
			string strMaterial = materialResolver.GetMaterialName(A_RSABar);
			int ID = A_RSABar.UniqueId;
			return CreateFamilyInstance(A_Nodes, A_Levels, ID, A_RSABar.StartNode, A_RSABar.EndNode, sectData, strMaterial);
		}

		internal RefFamilyInstance CreateFamilyInstance(Dictionary<long, RefModelBuilder.NodeData> A_Nodes, List<RefLevel> A_Levels, int A_ID, int A_NodeIDStart, int A_NodeIDEnd, IRobotBarSectionData A_SectionData, string A_Material)
		{
			if (A_SectionData == null)
			{
				return null;
			}
			RefModelBuilder.NodeData stNodeStart;
			if (!A_Nodes.TryGetValue(A_NodeIDStart, out stNodeStart))
			{
				return null;
			}
			RefModelBuilder.NodeData stNodeEnd;
			if (!A_Nodes.TryGetValue(A_NodeIDEnd, out stNodeEnd))
			{
				return null;
			}
			bool boolBarIsVertical;
			// The vertical flag is needed first because it chooses the Column or Beam geometry
			// passed to the section family lookup.
			if (!IsVertical(stNodeStart, stNodeEnd, out boolBarIsVertical))
			{
				return null;
			}
			REXFamilyType_Section rexType = sectionHelper.CreateSectionFamilyType(A_SectionData, boolBarIsVertical ? EElementType.Column : EElementType.Beam);
			if (rexType == null)
			{
				return null;
			}
			REXFamilyType_Material rexMaterialType = materialResolver.GetDefaultMaterialFamily(A_Material);
			if (rexMaterialType == null)
			{
				return null;
			}
			// Non-vertical bars still go through the section and material lookups before being
			// dropped here. Nothing is recorded in errorStatus for them.
			if (!boolBarIsVertical)
			{
				return null;
			}
			return CreateColumn(A_Levels, A_ID, stNodeStart, stNodeEnd, rexMaterialType, rexType);
		}

		/// <summary>
		/// The lower node is used as the base and the higher node as the top. The column is placed at
		/// the base node's coordinates with rotation always 0.
		/// </summary>
		internal RefColumn CreateColumn(List<RefLevel> A_Levels, int A_ID, RefModelBuilder.NodeData A_NodeBot, RefModelBuilder.NodeData A_NodeTop, REXFamilyType_Material A_MaterialType, REXFamilyType_Section A_SectionType)
		{
			RefColumn el = null;
			// Swaps the nodes so that the lower one is the base. For example, a start at Z=3 and
			// an end at Z=0 makes the end node the base.
			if (A_NodeBot.Z > A_NodeTop.Z)
			{
				RefModelBuilder.NodeData tmpNode = A_NodeBot;
				A_NodeBot = A_NodeTop;
				A_NodeTop = tmpNode;
			}
			RefLevel levelBot;
			double offsetBot;
			// Each end needs a level from TryGetFirstLevel. A failure at either end records
			// LoaderError and returns no column.
			if (!levelProvider.TryGetFirstLevel(A_Levels, A_NodeBot.Z, out levelBot, out offsetBot))
			{
				errorStatus.AddError(RsaErrorStatus.ErrorCodes.LoaderError);
				return null;
			}
			RefLevel levelTop;
			double offsetTop;
			if (!levelProvider.TryGetFirstLevel(A_Levels, A_NodeTop.Z, out levelTop, out offsetTop))
			{
				errorStatus.AddError(RsaErrorStatus.ErrorCodes.LoaderError);
				return null;
			}
			REXxyz pnt = new REXxyz(A_NodeBot.X, A_NodeBot.Y, A_NodeBot.Z);
			double rot = 0.0;
			// The casts below expect the location created by RefColumn(false) to be a
			// DataLocationPoint.
			el = new RefColumn(false);
			((DataLocationPoint)el.location).Point = pnt;
			((DataLocationPoint)el.location).Rotation = rot;
			el.baseLevel.LevelRef = levelBot;
			el.baseLevel.Offset = offsetBot;
			el.topLevel.LevelRef = levelTop;
			el.topLevel.Offset = offsetTop;
			el.SectionFT.ft = A_SectionType;
			el.MaterialFT.ft = A_MaterialType;
			// The id is stored as its decimal string, so 42 becomes "42".
			el.UnId = new RvtUniqueId(A_ID.ToString());
			return el;
		}

		/// <summary>
		/// Always returns false.
		/// </summary>
		public bool ShouldSkipColumn(RefColumn A_Column)
		{
			return false;
		}

		/// <summary>
		/// Always returns false.
		/// </summary>
		public bool ShouldMirrorColumn(RefColumn A_Column)
		{
			return false;
		}

		/// <summary>
		/// Always returns 0.
		/// </summary>
		public int GetColumnRank(RefColumn A_Column)
		{
			return 0;
		}
	}
}

namespace App.ResourceKeys
{
	/// <summary>
	/// Holds resource key strings. GetText looks a key up through the given system's Resources.Text
	/// and returns the result unchanged.
	/// </summary>
	internal static class ResourceKeys2
	{
		public const string RsaProtectionFailKey = "REXRSAProtectionFail";

		public const string MainContextBadVersionKey = "REXMainContextBadVersion";

		public const string MainContextNotSupportedKey = "REXMainContextNotSupported";

		public const string ProgressLoadKey = "REXProgressLoad";

		public const string ParametersBindingKey = "REXParametersBinding";

		public const string MessageNewerExtensionDataKey = "REXMessageNewerExtensionData";

		public const string LevelLowKey = "REXLevelLow";

		public const string LevelHighKey = "REXLevelHi";

		public const string LevelFreeKey = "REXLevelFree";

		public const string InitializationKey = "REXInitialization";

		public const string FileFilterKey = "REXFileFilter";

		public const string ErrorFileFilterKey = "REXErrorFileFilter";

		public static string GetText(Autodesk.REX.Common.IREXSystem A_System, string A_strKey)
		{
			return A_System.Resources.Text(A_strKey);
		}
	}
}
