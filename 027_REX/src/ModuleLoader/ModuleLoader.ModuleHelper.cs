/*
 * Finds a named module's files through the REX environment's path lookups and reads data from
 * them: localized strings from resource assemblies, icon images, the dll's product version, and an
 * application instance loaded from the dll. Each method builds a new environment from the current
 * engine, so these methods keep no state of their own; CreateExtensionInstance adds to the
 * resolver's shared search-path list. Two checks work on an application that is already loaded.
 * One compares referenced library versions with the versions it reports, and the other compares
 * the host product with the extension's context settings. Either check can show a message box.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Resources;
using Localization;
using Autodesk.REX.Common;

namespace ModuleLoader
{
	internal static class ModuleHelper
	{
		/// <summary>
		/// Tries the culture-specific text in the localization assembly first. It falls back to the
		/// neutral resources inside the module dll when that gives null or an empty string, and
		/// returns the fallback's result as it is.
		/// </summary>
		public static string GetResourceString(string sModuleName, string sStringsPath, string sTextKey)
		{
			string text = LoadResourceString(sModuleName, sStringsPath, sTextKey, true);
			if (string.IsNullOrEmpty(text))
			{
				text = LoadResourceString(sModuleName, sStringsPath, sTextKey, false);
			}
			return text;
		}

		/// <summary>
		/// The flag picks the assembly: true means &lt;localization
		/// path&gt;\&lt;name&gt;.Resources.dll, false means &lt;REX path&gt;\&lt;name&gt;.dll. A
		/// missing file or missing resources ends in an empty string, while a key absent from
		/// existing resources gives null.
		/// </summary>
		public static string LoadResourceString(string ModuleName, string StringsPath, string TextKey, bool LocalizationDll)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string text = "";
			text = ((!LocalizationDll) ? (rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "\\" + ModuleName + ".dll") : (rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Localization, ModuleName) + "\\" + ModuleName + ".Resources.dll"));
			string result = "";
			Assembly assembly = null;
			try
			{
				assembly = Assembly.LoadFile(text);
			}
			catch (Exception)
			{
			}
			if (assembly != null)
			{
				// The base name must match the embedded resource name. For module Foo and strings
				// path Resources.Strings.Texts the neutral name is
				// REX.Foo.Resources.Strings.Texts, and the localized name appends a dot and the
				// text of the environment's culture value.
				string name = (LocalizationDll ? ("REX." + ModuleName + "." + StringsPath + "." + rEXEnvironment.GetCultureInfo()) : ("REX." + ModuleName + "." + StringsPath));
				ResourceManager rm = new ResourceManager(name, assembly);
				try
				{
					// GetString throws when no resources exist under the base name; that case is
					// caught and the result stays empty.
					result = rm.GetString(TextKey);
				}
				catch (Exception)
				{
				}
				rm.ReleaseAllResources();
			}
			return result;
		}

		public static string GetModuleDescription(string ModuleName)
		{
			return GetResourceString(ModuleName, "Resources.Strings.Texts", "REX_ModuleDescription");
		}

		/// <summary>
		/// The check is a case-insensitive substring test. With extensions path C:\Ext, module path
		/// C:\Ext\Foo\ gives false and D:\Mods\Foo\ gives true. If either path is empty, the answer
		/// is false.
		/// </summary>
		public static bool IsExternalModule(string ModuleName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string path = rEXEnvironment.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Extensions);
			string modulePath = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName);
			if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(modulePath) && modulePath.ToLower().IndexOf(path.ToLower()) < 0)
			{
				return true;
			}
			return false;
		}

		public static Icon GetModuleIcon(string ModuleName)
		{
			return LoadIcon(ModuleName, "", LoadSmallIcon: true);
		}

		public static Icon GetModuleIconForVariant(string ModuleName, string ModuleSuffix)
		{
			return LoadIcon(ModuleName, ModuleSuffix, LoadSmallIcon: true);
		}

		/// <summary>
		/// Since the search always looks for an extension icon first, an Extension.ico wins over
		/// any named image. An .ico file is loaded directly. PNG and BMP files go through a Bitmap
		/// and an icon handle, and for BMP the color 212,208,200 is made transparent first. Returns
		/// null when no file is found.
		/// </summary>
		public static Icon LoadIcon(string ModuleName, string ModuleSuffix, bool LoadSmallIcon)
		{
			string iconPath = FindIconFile(ModuleName, ModuleSuffix, LoadSmallIcon, LoadExtensionIcon: true);
			if (!string.IsNullOrEmpty(iconPath))
			{
				string extension = Path.GetExtension(iconPath).ToLower();
				if (extension == ".ico")
				{
					return new Icon(iconPath);
				}
				Bitmap bitmap = new Bitmap(iconPath);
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

		public static string FindIconFile(string ModuleName, string ModuleSuffix, bool LoadSmallIcon, bool LoadExtensionIcon)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string path = "";
			if (LoadExtensionIcon)
			{
				// Extension.ico is tried in the resources folder, with a separator added, and then
				// in the REX module path, appended directly.
				path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
				path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
			}
			// Suffixes run from most specific to least. With suffix V2 and a small icon the order
			// is _V2_small.png, _V2_small.bmp, _small.png, _small.bmp, _V2.png, _V2.bmp, .png,
			// .bmp, so at each level PNG is tried before BMP.
			List<string> suffixes = new List<string>();
			if (LoadSmallIcon)
			{
				if (!string.IsNullOrEmpty(ModuleSuffix))
				{
					suffixes.Add("_" + ModuleSuffix + "_small.png");
					suffixes.Add("_" + ModuleSuffix + "_small.bmp");
				}
				suffixes.Add("_small.png");
				suffixes.Add("_small.bmp");
			}
			if (!string.IsNullOrEmpty(ModuleSuffix))
			{
				suffixes.Add("_" + ModuleSuffix + ".png");
				suffixes.Add("_" + ModuleSuffix + ".bmp");
			}
			suffixes.Add(".png");
			suffixes.Add(".bmp");
			// Each suffix gets four candidates, stopping at the first that exists: REX<suffix> in
			// the resources folder, then in the REX path, then <module><suffix> in the resources
			// folder, then in the REX path. Returns null after the last suffix fails.
			foreach (string suffix in suffixes)
			{
				path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\REX" + suffix;
				if (!File.Exists(path))
				{
					path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "REX" + suffix;
				}
				if (!File.Exists(path))
				{
					path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\" + ModuleName + suffix;
				}
				if (!File.Exists(path))
				{
					path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + ModuleName + suffix;
				}
				if (File.Exists(path))
				{
					return path;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns null if the dll is missing. The Version constructor throws if the product
		/// version string isn't two to four dot-separated numbers.
		/// </summary>
		public static Version GetModuleVersion(string ModuleName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + ModuleName + ".dll";
			Version result = null;
			if (File.Exists(path))
			{
				FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(path);
				result = new Version(versionInfo.ProductVersion);
			}
			return result;
		}

		public static string GetModuleDllPath(Autodesk.REX.Common.REXEnvironment REX_Environment, string ModuleName)
		{
			string path = REX_Environment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName);
			return path + ModuleName + ".dll";
		}

		public static Autodesk.REX.Common.REXApplicationInstance CreateApplicationInstance(string ModuleName)
		{
			return CreateExtensionInstance(ModuleName, ModuleName);
		}

		/// <summary>
		/// Loads &lt;REX path&gt;&lt;module&gt;.dll and instantiates
		/// REX.&lt;ApplicationName&gt;.Application from it; module Foo and application Bar give
		/// Foo.dll and REX.Bar.Application. Returns null if the dll is missing or LoadExtension
		/// fails.
		/// </summary>
		public static Autodesk.REX.Common.REXApplicationInstance CreateExtensionInstance(string ModuleName, string ApplicationName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string modulePath = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName);
			string text = modulePath + ModuleName + ".dll";
			if (File.Exists(text))
			{
				// The module folder is added to the shared search paths at most once, and it stays
				// there after loading.
				if (!App.Resolving.AssemblyResolver.extraSearchPaths.Contains(modulePath))
				{
					App.Resolving.AssemblyResolver.extraSearchPaths.Add(modulePath);
				}
				Autodesk.REX.Common.REXApplicationInstance rEXApplicationInstance = new Autodesk.REX.Common.REXApplicationInstance();
				if (rEXApplicationInstance.LoadExtension(text, "REX." + ApplicationName + ".Application"))
				{
					return rEXApplicationInstance;
				}
				return null;
			}
			return null;
		}

		/// <summary>
		/// Returns true at once, skipping the engine checks as well, when the application's
		/// assembly references nothing. Otherwise each outdated assembly's full name goes into
		/// AssembliesFound when that list is not null.
		/// </summary>
		public static bool CheckAssemblyVersions(REX.Common.REXApplication REX_Application, Autodesk.REX.Common.REXContext REX_Context, ref List<string> AssembliesFound, bool ShowErrorMessage)
		{
			AssemblyName[] referencedAssemblies = REX_Application.GetType().Assembly.GetReferencedAssemblies();
			if (referencedAssemblies != null && referencedAssemblies.Length > 0)
			{
				Version commonVersion = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Common));
				Version controlsVersion = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Controls));
				Version mathVersion = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Math));
				Version frameworkVersion = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Framework));
				bool upToDate = true;
				int lastIndex = referencedAssemblies.Length - 1;
				AssemblyName assemblyName;
				string lowerName;
				// Names match by case-insensitive substring. The loop stops at the first outdated
				// common, controls or math reference, so at most one of these is listed; for
				// example, Autodesk.REX.Common 2.0 against a required 2.1 is listed and later
				// references go unchecked.
				for (int i = 0; i <= lastIndex; i++)
				{
					assemblyName = referencedAssemblies[i];
					lowerName = assemblyName.Name.ToLower();
					if (lowerName.Contains("autodesk.rex.common") && assemblyName.Version < commonVersion)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.controls") && assemblyName.Version < controlsVersion)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.math") && assemblyName.Version < mathVersion)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
				}
				// The engine's System and Preferences assemblies are checked even after the loop
				// failed, so up to three names can be listed.
				if (REX_Context.Engine.System.GetType().Assembly.GetName().Version < frameworkVersion)
				{
					if (AssembliesFound != null)
					{
						AssembliesFound.Add(REX_Context.Engine.System.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				if (REX_Context.Engine.Preferences.GetType().Assembly.GetName().Version < frameworkVersion)
				{
					if (AssembliesFound != null)
					{
						AssembliesFound.Add(REX_Context.Engine.Preferences.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				if (ShowErrorMessage && !upToDate)
				{
					string message = REX_Application.GetText("REX_VersionInfo");
					if (message != null)
					{
						// Placeholders: %vern is the required file commonVersion, %verc this assembly's
						// commonVersion; a literal "\n" in the lowerName becomes a line break.
						message = message.Replace("%vern", REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.File));
						message = message.Replace("%verc", Versioning.VersionFormatter.FormatVersion(REX_Application.GetType().Assembly.GetName().Version, bAddRevision: true));
						message = message.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, message, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
				return upToDate;
			}
			return true;
		}

		/// <summary>
		/// Settings are found by the product type's enum name. No entry counts as supported, an
		/// entry marked unsupported fails, and otherwise the check fails only when the host version
		/// is below MinVersion.
		/// </summary>
		public static bool CheckContextSupport(REX.Common.REXApplication REX_Application, Autodesk.REX.Common.REXContext REX_Context, bool ShowErrorMessage)
		{
			bool result = true;
			bool tooOld = false;
			REX.Common.REXExtensionSettingsContext settingsContext = REX_Application.GetExtension().GetSettings().FindContext(REX_Context.Product.Type.ToString());
			if (settingsContext != null)
			{
				if (!settingsContext.Supported)
				{
					result = false;
				}
				else
				{
					// An empty minimum minVersion or an unknown product minVersion skips the minVersion
					// check.
					if (settingsContext.MinVersion != "" && REX_Context.Product.Version != null)
					{
						Version minVersion = new Version(settingsContext.MinVersion);
						// tooOld separates "host too old" from "not supported at all" for the
						// message chosen below.
						if (minVersion > REX_Context.Product.Version)
						{
							result = false;
							tooOld = true;
						}
					}
				}
			}
			else
			{
				result = true;
			}
			// The too-old case shows REXMainContextBadVersion and any other failure shows
			// REXMainContextNotSupported. Nothing is shown when the text is null.
			if (ShowErrorMessage && !result)
			{
				if (tooOld)
				{
					string message = RexResources.ResourceKeys.GetText(REX_Application.GetExtension().System.SystemBase, "REXMainContextBadVersion");
					if (message != null)
					{
						// For MinVersion 2012.1 and host 2011.0.0.0, %verp becomes 2012.1 and
						// %vere becomes 2011.0, because FormatVersion drops a zero build and
						// revision.
						message = message.Replace("%verp", settingsContext.MinVersion);
						message = message.Replace("%vere", Versioning.VersionFormatter.FormatVersion(REX_Context.Product.Version, bAddRevision: true));
						message = message.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, message, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
				else
				{
					string message = RexResources.ResourceKeys.GetText(REX_Application.GetExtension().System.SystemBase, "REXMainContextNotSupported");
					if (message != null)
					{
						message = message.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, message, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
			}
			return result;
		}
	}
}
