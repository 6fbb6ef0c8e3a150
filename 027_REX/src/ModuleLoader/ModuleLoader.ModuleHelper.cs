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
		/// Tries the culture-specific localization assembly first and falls back to the module's
		/// own assembly when that yields null or empty.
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

		public static string LoadResourceString(string ModuleName, string StringsPath, string TextKey, bool LocalizationDll)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string text = "";
			// Localization assemblies sit under the localization path as "<module>.Resources.dll";
			// otherwise the module dll itself is read.
			text = ((!LocalizationDll) ? (rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "\\" + ModuleName + ".dll") : (rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Localization, ModuleName) + "\\" + ModuleName + ".Resources.dll"));
			string result = "";
			Assembly assembly = null;
			try
			{
				// A missing or unloadable file leaves assembly null, so the method returns an
				// empty string instead of throwing.
				assembly = Assembly.LoadFile(text);
			}
			catch (Exception)
			{
			}
			if (assembly != null)
			{
				// The localized resource base name carries the current culture as a suffix, e.g.
				// "REX.Mod.Resources.Strings.Texts.en-US".
				string name = (LocalizationDll ? ("REX." + ModuleName + "." + StringsPath + "." + rEXEnvironment.GetCultureInfo()) : ("REX." + ModuleName + "." + StringsPath));
				ResourceManager rm = new ResourceManager(name, assembly);
				try
				{
					result = rm.GetString(TextKey);
				}
				catch (Exception)
				{
				}
				// Resources are released after each lookup, so every call reloads the resource
				// set.
				rm.ReleaseAllResources();
			}
			return result;
		}

		public static string GetModuleDescription(string ModuleName)
		{
			return GetResourceString(ModuleName, "Resources.Strings.Texts", "REX_ModuleDescription");
		}

		public static bool IsExternalModule(string ModuleName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string path = rEXEnvironment.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Extensions);
			string modulePath = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName);
			// A module counts as external only when both paths are known and the module path does
			// not contain the extensions path, compared case-insensitively.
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

		public static Icon LoadIcon(string ModuleName, string ModuleSuffix, bool LoadSmallIcon)
		{
			string iconPath = FindIconFile(ModuleName, ModuleSuffix, LoadSmallIcon, LoadExtensionIcon: true);
			if (!string.IsNullOrEmpty(iconPath))
			{
				string extension = Path.GetExtension(iconPath).ToLower();
				// Icon files are used directly; other formats go through a bitmap converted to an
				// icon handle.
				if (extension == ".ico")
				{
					return new Icon(iconPath);
				}
				Bitmap bitmap = new Bitmap(iconPath);
				if (bitmap != null)
				{
					if (extension != ".png")
					{
						// Non-PNG bitmaps have no alpha channel, so this fixed gray is keyed out
						// as transparent.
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
			string text = "";
			// An Extension.ico in the resources folder or the module folder takes precedence over
			// every named icon.
			if (LoadExtensionIcon)
			{
				text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\Extension.ico";
				if (File.Exists(text))
				{
					return text;
				}
				// The REX module path is joined without a separator here and below, unlike the
				// resources path.
				text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "Extension.ico";
				if (File.Exists(text))
				{
					return text;
				}
			}
			// Candidates run from most to least specific: suffixed small, plain small, suffixed
			// full size, plain full size; PNG before BMP at each level.
			List<string> list = new List<string>();
			if (LoadSmallIcon)
			{
				if (!string.IsNullOrEmpty(ModuleSuffix))
				{
					list.Add("_" + ModuleSuffix + "_small.png");
					list.Add("_" + ModuleSuffix + "_small.bmp");
				}
				list.Add("_small.png");
				list.Add("_small.bmp");
			}
			if (!string.IsNullOrEmpty(ModuleSuffix))
			{
				list.Add("_" + ModuleSuffix + ".png");
				list.Add("_" + ModuleSuffix + ".bmp");
			}
			list.Add(".png");
			list.Add(".bmp");
			// For each candidate, the name "REX<suffix>" is tried before "<module><suffix>", and
			// the resources folder before the module folder.
			foreach (string item in list)
			{
				text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\REX" + item;
				if (!File.Exists(text))
				{
					text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + "REX" + item;
				}
				if (!File.Exists(text))
				{
					text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Resources, ModuleName) + "\\" + ModuleName + item;
				}
				if (!File.Exists(text))
				{
					text = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + ModuleName + item;
				}
				if (File.Exists(text))
				{
					return text;
				}
			}
			return null;
		}

		public static Version GetModuleVersion(string ModuleName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string path = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName) + ModuleName + ".dll";
			Version result = null;
			if (File.Exists(path))
			{
				FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(path);
				// Throws if the product version string is not a parsable version; returns null
				// when the dll does not exist.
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

		public static Autodesk.REX.Common.REXApplicationInstance CreateExtensionInstance(string ModuleName, string ApplicationName)
		{
			Autodesk.REX.Common.REXEnvironment rEXEnvironment = new Autodesk.REX.Common.REXEnvironment(EngineLocator.GetEngine());
			string modulePath = rEXEnvironment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.REX, ModuleName);
			string text = modulePath + ModuleName + ".dll";
			if (File.Exists(text))
			{
				// Each module path is recorded once so it can be used later for resolution.
				if (!App.Resolving.AssemblyResolver.extraSearchPaths.Contains(modulePath))
				{
					App.Resolving.AssemblyResolver.extraSearchPaths.Add(modulePath);
				}
				Autodesk.REX.Common.REXApplicationInstance rEXApplicationInstance = new Autodesk.REX.Common.REXApplicationInstance();
				// Loading succeeds only when the dll exposes the type
				// "REX.<ApplicationName>.Application".
				if (rEXApplicationInstance.LoadExtension(text, "REX." + ApplicationName + ".Application"))
				{
					return rEXApplicationInstance;
				}
				return null;
			}
			return null;
		}

		/// <summary>
		/// Returns false when a referenced REX Common, Controls or Math assembly is older than the
		/// version the application requires, or when the engine's System or Preferences assembly is
		/// older than the framework version.
		/// </summary>
		public static bool CheckAssemblyVersions(REX.Common.REXApplication REX_Application, Autodesk.REX.Common.REXContext REX_Context, ref List<string> AssembliesFound, bool ShowErrorMessage)
		{
			AssemblyName[] referencedAssemblies = REX_Application.GetType().Assembly.GetReferencedAssemblies();
			if (referencedAssemblies != null && referencedAssemblies.Length > 0)
			{
				Version version = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Common));
				Version version2 = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Controls));
				Version version3 = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Math));
				Version version4 = new Version(REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.Framework));
				bool flag = true;
				int num = referencedAssemblies.Length - 1;
				AssemblyName assemblyName;
				string text;
				// Stops at the first outdated reference, so AssembliesFound gets at most one entry
				// from this loop.
				for (int i = 0; i <= num; i++)
				{
					assemblyName = referencedAssemblies[i];
					text = assemblyName.Name.ToLower();
					if (text.Contains("autodesk.rex.common") && assemblyName.Version < version)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						flag = false;
						break;
					}
					if (text.Contains("autodesk.rex.controls") && assemblyName.Version < version2)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						flag = false;
						break;
					}
					if (text.Contains("autodesk.rex.math") && assemblyName.Version < version3)
					{
						if (AssembliesFound != null)
						{
							AssembliesFound.Add(assemblyName.FullName);
						}
						flag = false;
						break;
					}
				}
				// The engine checks run even after a failure in the loop, so up to three names can
				// be collected.
				if (REX_Context.Engine.System.GetType().Assembly.GetName().Version < version4)
				{
					if (AssembliesFound != null)
					{
						AssembliesFound.Add(REX_Context.Engine.System.GetType().Assembly.GetName().FullName);
					}
					flag = false;
				}
				if (REX_Context.Engine.Preferences.GetType().Assembly.GetName().Version < version4)
				{
					if (AssembliesFound != null)
					{
						AssembliesFound.Add(REX_Context.Engine.Preferences.GetType().Assembly.GetName().FullName);
					}
					flag = false;
				}
				if (ShowErrorMessage && !flag)
				{
					string text2 = REX_Application.GetText("REX_VersionInfo");
					if (text2 != null)
					{
						// Placeholders: %vern is the required file version, %verc this assembly's
						// version; a literal "\n" in the text becomes a line break.
						text2 = text2.Replace("%vern", REX_Application.GetVersion(Autodesk.REX.Common.REXVersionType.File));
						text2 = text2.Replace("%verc", Versioning.VersionFormatter.FormatVersion(REX_Application.GetType().Assembly.GetName().Version, bAddRevision: true));
						text2 = text2.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, text2, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
				return flag;
			}
			// An application without referenced assemblies always passes.
			return true;
		}

		public static bool CheckContextSupport(REX.Common.REXApplication REX_Application, Autodesk.REX.Common.REXContext REX_Context, bool ShowErrorMessage)
		{
			bool result = true;
			bool flag = false;
			// A host product type with no settings entry is treated as supported.
			REX.Common.REXExtensionSettingsContext rEXExtensionSettingsContext = REX_Application.GetExtension().GetSettings().FindContext(REX_Context.Product.Type.ToString());
			if (rEXExtensionSettingsContext != null)
			{
				if (!rEXExtensionSettingsContext.Supported)
				{
					result = false;
				}
				else
				{
					// An empty minimum version or an unknown product version skips the version
					// check.
					if (rEXExtensionSettingsContext.MinVersion != "" && REX_Context.Product.Version != null)
					{
						Version version = new Version(rEXExtensionSettingsContext.MinVersion);
						// flag separates "host too old" from "not supported at all" for the
						// message chosen below.
						if (version > REX_Context.Product.Version)
						{
							result = false;
							flag = true;
						}
					}
				}
			}
			else
			{
				result = true;
			}
			if (ShowErrorMessage && !result)
			{
				if (flag)
				{
					string text = RexResources.ResourceKeys.GetText(REX_Application.GetExtension().System.SystemBase, "REXMainContextBadVersion");
					if (text != null)
					{
						text = text.Replace("%verp", rEXExtensionSettingsContext.MinVersion);
						text = text.Replace("%vere", Versioning.VersionFormatter.FormatVersion(REX_Context.Product.Version, bAddRevision: true));
						text = text.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, text, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
				else
				{
					string text2 = RexResources.ResourceKeys.GetText(REX_Application.GetExtension().System.SystemBase, "REXMainContextNotSupported");
					if (text2 != null)
					{
						text2 = text2.Replace("\\n", "\n");
						global::System.Windows.Forms.MessageBox.Show(REX_Context.Control.Parent, text2, REX_Application.GetText("REX_ModuleDescription"), global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Asterisk);
					}
				}
			}
			return result;
		}
	}
}
