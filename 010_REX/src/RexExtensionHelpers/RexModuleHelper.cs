/*
 * Static helpers that locate an extension module's files through a REXEnvironment built from the
 * configured service name, then read resources, icons, versions and application instances from
 * them. Each method builds its own environment and joins paths by hand: PATH_EXT_APPDATA paths are
 * joined with no separator, and the other path types with a backslash. Resource text is read from
 * a localized resource assembly first and from the main module assembly second. Two checks compare
 * the application's references and the host context against required versions, and can show a
 * message box when a check fails.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.Resources;
using System.Diagnostics;
using System.Collections.Generic;
using System.Drawing.Imaging;
using Autodesk.REX.Common;

namespace RexExtensionHelpers
{
	internal static class RexModuleHelper
	{
		// Methods
		public static string GetResourceString (string moduleName, string resourceName, string key) {
			// A null or empty localized result falls back to the neutral resources in the main
			// module assembly.
			string text = ReadResourceString(moduleName, resourceName, key, true);
			if (string.IsNullOrEmpty(text))
			{
				text = ReadResourceString(moduleName, resourceName, key, false);
			}
			return text;
		}
		
		/// <summary>
		/// Returns "" when loading the assembly or the resource lookup throws;
		/// ResourceManager.GetString gives null for a missing key. The localized file is
		/// "&lt;module&gt;.Resources.dll" under PATH_EXT_REX. The neutral file is
		/// "&lt;module&gt;.dll" under PATH_EXT_APPDATA.
		/// </summary>
		public static string ReadResourceString (string moduleName, string resourceName, string key, bool localized) {
			REXEnvironment item = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
			string str = "";
			if (localized)
			{
				str = item.GetModulePath(REXEnvironment.PathType.PATH_EXT_REX, moduleName) + "\\" + moduleName + ".Resources.dll";
			}
			else
			{
				str = item.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + "\\" + moduleName + ".dll";
			}
			string text = "";
			Assembly assembly = null;
			try
			{
				assembly = Assembly.LoadFile(str);
			}
			catch
			{
			}
			if (assembly != null)
			{
				ResourceManager resourceManager;
				if (localized)
				{
					// The localized base name ends with the environment's culture; the neutral one
					// has no culture part.
					resourceManager = new ResourceManager("REX." + moduleName + "." + resourceName + "." + item.GetCultureInfo(), assembly);
				}
				else
				{
					resourceManager = new ResourceManager("REX." + moduleName + "." + resourceName, assembly);
				}
				try
				{
					text = resourceManager.GetString(key);
				}
				catch
				{
				}
				// Frees the resource sets cached by this manager. The loaded assembly stays
				// loaded.
				resourceManager.ReleaseAllResources();
			}
			return text;
		}
		
		public static string GetModuleDescription (string moduleName) {
			return GetResourceString(moduleName, "Resources.Strings.Texts", "REX_ModuleDescription");
		}
		
		public static bool IsOutsideInstallPath (string moduleName) {
			REXEnvironment environment = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
			string path = environment.GetPath(REXEnvironment.PathType.PATH_EXT);
			string strB = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName);
			// True only when both paths are known and the module's APPDATA path does not contain
			// the extension root, compared case-insensitively. An empty path on either side gives
			// false.
			if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(strB) && strB.ToLower().IndexOf(path.ToLower()) < 0)
			{
				return true;
			}
			return false;
		}
		
		public static Icon LoadIcon (string moduleName) {
			return LoadIconFile(moduleName, "", true);
		}
		
		public static Icon LoadIconForVariant (string moduleName, string variant) {
			return LoadIconFile(moduleName, variant, true);
		}
		
		/// <summary>
		/// Returns null when no file is found. An .ico is loaded directly. Any other file is read
		/// as a bitmap and turned into an icon through GetHicon, with the fixed RGB color made
		/// transparent unless the file is a PNG. Both public wrappers pass small as true.
		/// </summary>
		public static Icon LoadIconFile (string moduleName, string variant, bool small) {
			string text = FindIconPath(moduleName, variant, small, true);
			if (!string.IsNullOrEmpty(text))
			{
				string extension = Path.GetExtension(text).ToLower();
				if (extension == ".ico")
				{
					return new Icon(text);
				}
				Bitmap bitmap = new Bitmap(text);
				if (bitmap != null)
				{
					if (extension != ".png")
					{
						bitmap.MakeTransparent(Color.FromArgb(212, 208, 200));
					}
					IntPtr hicon = bitmap.GetHicon();
					return Icon.FromHandle(hicon);
				}
			}
			return null;
		}
		
		/// <summary>
		/// With allowIco, Extension.ico is tried first in the REX_APPDATA module folder and then in
		/// the APPDATA folder. After that the bitmap suffixes are tried in order. Returns null when
		/// nothing exists.
		/// </summary>
		public static string FindIconPath (string moduleName, string variant, bool small, bool allowIco) {
			REXEnvironment environment = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
			string path = "";
			if (allowIco)
			{
				path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_REX_APPDATA, moduleName) + "\\Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
				path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + "Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
			}
			string[] extensions = new string[2] {
				".png",
				".bmp"
			};
			// Suffixes run from most to least specific. For variant "v" with small set, the order
			// is "_v_small.png", "_v_small.bmp", "_small.png", "_small.bmp", "_v.png", "_v.bmp",
			// ".png", ".bmp".
			List<string> suffixes = new List<string>();
			if (small)
			{
				if (!string.IsNullOrEmpty(variant))
				{
					foreach (string ext in extensions)
					{
						suffixes.Add("_" + variant + "_small" + ext);
					}
				}
				foreach (string ext in extensions)
				{
					suffixes.Add("_small" + ext);
				}
			}
			if (!string.IsNullOrEmpty(variant))
			{
				foreach (string ext in extensions)
				{
					suffixes.Add("_" + variant + ext);
				}
			}
			foreach (string extension in extensions)
			{
				suffixes.Add(extension);
			}
			// Each suffix tries four candidates: "REX" plus the suffix in REX_APPDATA and then
			// APPDATA, then the module name plus the suffix in the same two folders. The first
			// file that exists wins.
			foreach (string suffix in suffixes)
			{
				path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_REX_APPDATA, moduleName) + "\\REX" + suffix;
				if (!File.Exists(path))
				{
					path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + "REX" + suffix;
				}
				if (!File.Exists(path))
				{
					path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_REX_APPDATA, moduleName) + "\\" + moduleName + suffix;
				}
				if (!File.Exists(path))
				{
					path = environment.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + moduleName + suffix;
				}
				if (File.Exists(path))
				{
					return path;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Reads the product version of the module DLL under APPDATA, or returns null when the file
		/// is missing. new Version throws if ProductVersion is not a dotted numeric text.
		/// </summary>
		public static Version GetModuleVersion (string moduleName) {
			REXEnvironment item = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
			string path = item.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + moduleName + ".dll";
			Version result = null;
			if (File.Exists(path))
			{
				FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(path);
				result = new Version(versionInfo.ProductVersion);
			}
			return result;
		}
		
		public static string GetModuleAssemblyPath (REXEnvironment obj, string moduleName) {
			return obj.GetModulePath(REXEnvironment.PathType.PATH_EXT_APPDATA, moduleName) + moduleName + ".dll";
		}
		
		public static REXApplicationInstance LoadApplication (string moduleName) {
			// Uses the module name as the application name as well.
			return LoadApplicationExtension(moduleName, moduleName);
		}
		
		/// <summary>
		/// Adds the module folder to the resolver's extra search paths once, then loads type
		/// "REX.&lt;applicationName&gt;.Application" from the module DLL. Returns null when the DLL
		/// is missing or LoadExtension reports failure; the search path stays added either way.
		/// </summary>
		public static REXApplicationInstance LoadApplicationExtension (string moduleName, string applicationName) {
			REXEnvironment item = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
			REXEnvironment.PathType pathType = REXEnvironment.PathType.PATH_EXT_APPDATA;
			string modulePath = item.GetModulePath(pathType, moduleName);
			string assemblyPath = modulePath + moduleName + ".dll";
			if (File.Exists(assemblyPath))
			{
				if (!App.Resolving.AssemblyResolver.extraSearchPaths.Contains(modulePath))
				{
					App.Resolving.AssemblyResolver.extraSearchPaths.Add(modulePath);
				}
				REXApplicationInstance rEXApplicationInstance = new REXApplicationInstance();
				if (rEXApplicationInstance.LoadExtension(assemblyPath, "REX." + applicationName + ".Application"))
				{
					return rEXApplicationInstance;
				}
				return null;
			}
			
			return null;
		}
		
		/// <summary>
		/// Each REX common, controls or math reference must be at least the version the application
		/// reports. Checking stops at the first such failure, but the host system and preferences
		/// assemblies are always checked against the product version. With no references at all,
		/// the result is true.
		/// </summary>
		/// <summary>
		/// The version a module gives for a kind; a module that gives none (an empty text) asks for
		/// no least version of that kind.
		/// </summary>
		private static Version ModuleVersion (string text) {
			return string.IsNullOrEmpty(text) ? new Version(0, 0) : new Version(text);
		}

		public static bool CheckVersionCompatibility (REX.Common.REXApplication application, REXContext context, ref List<string> failedAssemblies, bool showMessage) {
			AssemblyName[] referencedAssemblies = application.GetType().Assembly.GetReferencedAssemblies();
			if (referencedAssemblies != null && referencedAssemblies.Length > 0)
			{
				Version commonVersion = ModuleVersion(application.GetVersion(REXVersionType.VER_BASEMODULE_INTERNAL));
				Version controlsVersion = ModuleVersion(application.GetVersion(REXVersionType.VER_CONTROLMODULE));
				Version mathVersion = ModuleVersion(application.GetVersion(REXVersionType.VER_MATHMODULE));
				Version productVersion = ModuleVersion(application.GetVersion(REXVersionType.VER_PRODUCT_INTERNAL));
				bool upToDate = true;
				foreach (AssemblyName item in referencedAssemblies)
				{
					// Names are matched by lowercase substring, so every referenced assembly whose
					// name contains a fragment is checked against that fragment's version.
					string lowerName = item.Name.ToLower();
					if (lowerName.Contains("autodesk.rex.common") && item.Version < commonVersion)
					{
						if (failedAssemblies != null)
						{
							failedAssemblies.Add(item.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.controls") && item.Version < controlsVersion)
					{
						if (failedAssemblies != null)
						{
							failedAssemblies.Add(item.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.math") && item.Version < mathVersion)
					{
						if (failedAssemblies != null)
						{
							failedAssemblies.Add(item.FullName);
						}
						upToDate = false;
						break;
					}
				}
				// The host system and preferences are judged by the versions of the assemblies
				// that define their types.
				if (context.Engine.System.GetType().Assembly.GetName().Version < productVersion)
				{
					if (failedAssemblies != null)
					{
						failedAssemblies.Add(context.Engine.System.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				if (context.Engine.Preferences.GetType().Assembly.GetName().Version < productVersion)
				{
					if (failedAssemblies != null)
					{
						failedAssemblies.Add(context.Engine.Preferences.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				// The message is shown only when requested and only if the application supplies
				// "REX_VersionInfo". %vern becomes the product version text and %verc the
				// formatted version of the application assembly; the two-character sequence
				// backslash-n becomes a line break.
				if (showMessage && !upToDate)
				{
					string message = application.GetText("REX_VersionInfo");
					if (message != null)
					{
						message = message.Replace("%vern", application.GetVersion(REXVersionType.VER_PRODUCT));
						message = message.Replace("%verc", Versioning.VersionFormatter.FormatVersion(application.GetType().Assembly.GetName().Version, true));
						message = message.Replace("\\n", "\n");
						MessageBox.Show(context.Control.Parent, message, application.GetText("REX_ModuleDescription"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
				return upToDate;
			}
			// An application with no references skips the host checks too.
			return true;
		}
		
		/// <summary>
		/// A context missing from the settings counts as supported. An empty MinVersion sets no
		/// lower bound. tooOld marks a too-old host, which gets a different message from an
		/// unsupported one.
		/// </summary>
		public static bool CheckContextSupported (REX.Common.REXApplication application, REXContext context, bool showMessage) {
			bool supported = true;
			bool tooOld = false;
			// Settings are found by the product type's name. A context marked Supported is still
			// rejected when its MinVersion is above the product version: MinVersion "2.1" against
			// product 2.0 sets tooOld. A null product version skips the version test.
			REX.Common.REXExtensionSettingsContext settingsContext = application.GetExtension().GetSettings().FindContext(context.Product.Type.ToString());
			if (settingsContext != null)
			{
				if (!settingsContext.Supported)
				{
					supported = false;
				}
				else if (settingsContext.MinVersion != "" && context.Product.Version != null)
				{
					// new Version throws when MinVersion is not a dotted numeric text.
					Version minVersion = new Version(settingsContext.MinVersion);
					if (minVersion > context.Product.Version)
					{
						supported = false;
						tooOld = true;
					}
				}
			}
			else
			{
				supported = true;
			}
			if (showMessage && !supported)
			{
				if (tooOld)
				{
					// %verp becomes the required minimum and %vere the formatted product version.
					// The text comes from the system's resource keys, while the title comes from
					// the application.
					string message = RexResources.ResourceKeys.GetText(application.GetExtension().System.SystemBase, "REXMainContextBadVersion");
					if (message != null)
					{
						message = message.Replace("%verp", settingsContext.MinVersion);
						message = message.Replace("%vere", Versioning.VersionFormatter.FormatVersion(context.Product.Version, true));
						message = message.Replace("\\n", "\n");
						MessageBox.Show(context.Control.Parent, message, application.GetText("REX_ModuleDescription"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
				else
				{
					string message = RexResources.ResourceKeys.GetText(application.GetExtension().System.SystemBase, "REXMainContextNotSupported");
					if (message != null)
					{
						message = message.Replace("\\n", "\n");
						MessageBox.Show(context.Control.Parent, message, application.GetText("REX_ModuleDescription"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
			}
			return supported;
		}
	}
}
