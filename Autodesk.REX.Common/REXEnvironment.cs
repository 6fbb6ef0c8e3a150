// The REX engine's environment (Autodesk.REX.Common): where the engine, its modules and their data
// lie, and LoadEngine, which puts the engine's services into a run context.
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Xml;
using Autodesk.REX.Core;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// Made with a service (engine version) name or with the path of a module's assembly. The engine
	/// root is the folder of the engine's assembly, or the REX_ROOT environment variable when set.
	/// </summary>
	public class REXEnvironment
	{
		/// <summary>
		/// Kinds of folders. The parts name them differently; names of one folder share a value.
		/// </summary>
		public enum PathType
		{
			REX = 0,
			Application = REX,
			PathTypeApplications = REX,
			ThisBinary = REX,
			bin = REX,
			BIN = REX,
			Assembly = REX,
			BaseCommon = REX,
			RInstallDir = REX, // 016: the install folder of the engine's shared assemblies
			EnvironmentProduct = REX,
			Module = 1,
			EXTENSION = Module,
			Extensions = Module,
			MAINEXTENSIONS = Module,
			PATH_EXT = Module,
			PATH_EXT_REX = Module,
			PATH_EXT_APPDATA = Module,
			PATH_EXT_REX_APPDATA = Module,
			PATH_PRIVATE = Module,
			Content = 2,
			Resources = 3,
			Resource = Resources,
			Localization = Resources,
			DATA = 4,
			REX_PathDataCommon = DATA,
			ProdComplArchiv = DATA,
			Etc = DATA,
			PATH_SHARED = DATA,
			Inst_Common_Data = DATA, // 016: the common data of a host's install
			SCRIPT = DATA,
			UserCommon = 5,
			PathTypeUser = UserCommon,
			EnvironmentUser = UserCommon,
			PATH_SETTINGS = UserCommon,
			PathTypeSystem = 6,
			EnvironmentAlluser = PathTypeSystem,
			PathTypeConfig = 7,
		}

		private readonly string name;

		/// <summary>The environment of the engine's configured version (EngineLocator).</summary>
		public REXEnvironment()
			: this(EngineLocator.GetEngineVersionName())
		{
		}

		public REXEnvironment(string Name)
		{
			name = Name ?? "";
		}

		/// <summary>The service or version name the environment was made with.</summary>
		public string Name
		{
			get { return name; }
		}

		/// <summary>
		/// The engine's root folder.
		/// </summary>
		public static string Root
		{
			get
			{
				string root = System.Environment.GetEnvironmentVariable("REX_ROOT");
				if (!string.IsNullOrEmpty(root))
					return root;
				return Path.GetDirectoryName(typeof(REXEnvironment).Assembly.Location);
			}
		}

		public string GetPath(PathType Type)
		{
			switch (Type)
			{
				case PathType.REX:
					return Root;
				case PathType.Module:
					return Path.Combine(Root, "Modules");
				case PathType.Content:
					return Path.Combine(Root, "Content");
				case PathType.Resources:
					return Path.Combine(Root, "Resources");
				case PathType.DATA:
					return Path.Combine(Root, "Data");
				case PathType.UserCommon:
					return Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "REX");
				case PathType.PathTypeSystem:
					return Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "REX");
				case PathType.PathTypeConfig:
					return Path.Combine(Root, "Config");
			}
			return Root;
		}

		/// <summary>
		/// The folder of a product (or other subfolder) under a kind of folder.
		/// </summary>
		public string GetPath(PathType Type, string Product)
		{
			if (string.IsNullOrEmpty(Product))
				return GetPath(Type);
			return Path.Combine(GetPath(Type), Product);
		}

		/// <summary>
		/// The folder of a module under a kind of folder, ending with a separator, so that callers
		/// may append a file name directly.
		/// </summary>
		public string GetModulePath(PathType Type, string ModuleName)
		{
			string path = GetPath(Type, ModuleName);
			if (!path.EndsWith(Path.DirectorySeparatorChar.ToString()))
				path += Path.DirectorySeparatorChar;
			return path;
		}

		/// <summary>
		/// The module file for the bitness of the process: the same name in an "x64" or "x86"
		/// subfolder when there is one, otherwise the path itself.
		/// </summary>
		public static string LocateModuleX86X64(string ModulePath)
		{
			if (string.IsNullOrEmpty(ModulePath))
				return ModulePath;
			string folder = Path.GetDirectoryName(ModulePath);
			string candidate = Path.Combine(Path.Combine(folder ?? "", IntPtr.Size == 8 ? "x64" : "x86"), Path.GetFileName(ModulePath));
			return File.Exists(candidate) ? candidate : ModulePath;
		}

		private static string FolderFile
		{
			get { return Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), Path.Combine("REX", "DocumentsLocation.txt")); }
		}

		/// <summary>
		/// The folder the user last kept documents in (file dialogs start there); the user's
		/// documents folder at first.
		/// </summary>
		public string GetDocumentsLocation()
		{
			try
			{
				if (File.Exists(FolderFile))
				{
					string folder = File.ReadAllText(FolderFile).Trim();
					if (Directory.Exists(folder))
						return folder;
				}
			}
			catch (Exception)
			{
			}
			return System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
		}

		public void SetDocumentsLocation(string Folder)
		{
			if (string.IsNullOrEmpty(Folder))
				return;
			try
			{
				Directory.CreateDirectory(Path.GetDirectoryName(FolderFile));
				File.WriteAllText(FolderFile, Folder);
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// The folder of data common to the engine's modules: the user's (PerUser) or all users'
		/// one, the data the install lays out in the engine's Data folder (the families of the BIM
		/// host, for one); created when Create is set.
		/// </summary>
		public string GetCommonDataLocation(bool Create, bool PerUser)
		{
			string folder = PerUser ? GetPath(PathType.UserCommon) : GetPath(PathType.DATA);
			if (Create)
			{
				try
				{
					Directory.CreateDirectory(folder);
				}
				catch (Exception)
				{
				}
			}
			return folder;
		}

		/// <summary>
		/// Name of the user interface culture the engine runs in (e.g. "en-US").
		/// </summary>
		public string GetCultureInfo()
		{
			return Thread.CurrentThread.CurrentUICulture.Name;
		}

		/// <summary>
		/// Fills the product data of the context from the product's description in the data folder
		/// (DATA/&lt;product type&gt;/product.xml: elements &lt;data name="..."&gt;value&lt;/data&gt;).
		/// Returns false when there is none.
		/// </summary>
		public bool LoadProduct(ref REXContext Context)
		{
			if (Context == null)
				return false;
			string file = Path.Combine(GetPath(PathType.DATA, Context.Product.Type.ToString()), "product.xml");
			if (!File.Exists(file))
				return false;
			try
			{
				XmlDocument document = new XmlDocument();
				document.Load(file);
				foreach (XmlNode node in document.GetElementsByTagName("data"))
				{
					string key = REXXMLHelper.GetAttributeAsString(node, "name");
					if (key != "")
						Context.Product.Data[key] = node.InnerText;
				}
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Loads the engine into the context: its system (tools, resources, errors, licence level),
		/// units and preferences. The units system follows the context's.
		/// </summary>
		public bool LoadEngine(ref REXContext Context)
		{
			if (Context == null)
				return false;
			REXEngine engine = new REXEngine(this);
			Context.Engine.System = engine.System;
			Context.Engine.Units = engine.Units;
			Context.Engine.Preferences = engine.Preferences;
			Context.Engine.Units.UnitsSystem = Context.Control.UnitsSystem;
			if (string.IsNullOrEmpty(Context.Control.EngineVersion))
				Context.Control.EngineVersion = name;
			if (string.IsNullOrEmpty(Context.Product.VersionName))
				Context.Product.VersionName = name;
			return true;
		}
	}
}
