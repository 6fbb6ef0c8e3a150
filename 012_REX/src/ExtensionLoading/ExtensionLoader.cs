/*
 * Locates and loads per-module files for REX extensions: localized strings from resource
 * assemblies, icons from data or extension folders, file versions and the extension assembly
 * itself. It also checks a loaded application against the versions of the libraries it references
 * and against the host product. Each lookup builds a fresh REXEnvironment from the
 * column-connection engine name and asks it for module folders by path type, so no state is kept
 * between calls. String lookups try the satellite resources assembly before the module dll, and
 * icon loading goes through FindIconPath, which probes a fixed order of file names. The two check
 * methods can show a message box and return whether the module may run.
 */
using Autodesk.REX.Common;
using REX.Common;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace ExtensionLoading
{
	internal static class ExtensionLoader
	{
		/// <summary>
		/// The culture-specific resources assembly is tried first; the module's own dll is used
		/// only when that gives null or empty. The result can still be null or empty when neither
		/// assembly has the key.
		/// </summary>
		public static string GetLocalizedString(string moduleName, string resourceName, string key)
		{
			string text = ExtensionLoader.LoadResourceString(moduleName, resourceName, key, true);
			if (string.IsNullOrEmpty(text))
			{
				text = ExtensionLoader.LoadResourceString(moduleName, resourceName, key, false);
			}
			return text;
		}

		/// <summary>
		/// fromResources picks both the file and the manifest name: SCRIPT folder plus
		/// "&lt;module&gt;.Resources.dll" with a name ending in the culture, or EXTENSION folder
		/// plus "&lt;module&gt;.dll" with no culture part. Example: module "Foo", resource
		/// "Resources.Strings.Texts" gives "REX.Foo.Resources.Strings.Texts.&lt;culture&gt;" in the
		/// first case and "REX.Foo.Resources.Strings.Texts" in the second.
		/// </summary>
		public static string LoadResourceString(string moduleName, string resourceName, string key, bool fromResources)
		{
			REXEnvironment rexenvironment = new REXEnvironment(EngineLocator.GetColumnConnectionEngineName());
			string text;
			if (fromResources)
			{
				text = rexenvironment.GetModulePath(REXEnvironment.PathType.SCRIPT, moduleName) + "\\" + moduleName + ".Resources.dll";
			}
			else
			{
				text = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName) + "\\" + moduleName + ".dll";
			}
			string result = "";
			Assembly assembly = null;
			// Load failures such as a missing file or a bad image are swallowed, so the method
			// returns "" rather than throwing.
			try
			{
				assembly = Assembly.LoadFile(text);
			}
			catch
			{
			}
			if (assembly != null)
			{
				string name;
				if (fromResources)
				{
					name = string.Concat(new string[]
					{
						"REX.",
						moduleName,
						".",
						resourceName,
						".",
						rexenvironment.GetCultureInfo()
					});
				}
				else
				{
					name = "REX." + moduleName + "." + resourceName;
				}
				System.Resources.ResourceManager resourceManager = new System.Resources.ResourceManager(name, assembly);
				// GetString throws when no matching resource set exists in the assembly; catching
				// it keeps result at "". An unknown key instead yields null.
				try
				{
					result = resourceManager.GetString(key);
				}
				catch
				{
				}
				resourceManager.ReleaseAllResources();
			}
			return result;
		}

		public static string GetModuleDescription(string moduleName)
		{
			return ExtensionLoader.GetLocalizedString(moduleName, "Resources.Strings.Texts", "REX_ModuleDescription");
		}

		/// <summary>
		/// This is true only when both paths are known and the module's extension folder does not
		/// contain the main extensions path, compared case-insensitively as a substring. Example:
		/// with main "C:\X\Ext", a module at "c:\x\ext\Foo\" gives false and one at "D:\Other\Foo\"
		/// gives true. If either path is empty, the result is false.
		/// </summary>
		public static bool IsExternalModule(string moduleName)
		{
			REXEnvironment rexenvironment = new REXEnvironment(EngineLocator.GetColumnConnectionEngineName());
			string path = rexenvironment.GetPath(REXEnvironment.PathType.MAINEXTENSIONS);
			string modulePath = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName);
			return !string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(modulePath) && modulePath.ToLower().IndexOf(path.ToLower()) < 0;
		}

		public static Icon GetExtensionIcon(string moduleName)
		{
			return ExtensionLoader.LoadIcon(moduleName, "", true);
		}

		public static Icon GetExtensionIconForName(string moduleName, string iconName)
		{
			return ExtensionLoader.LoadIcon(moduleName, iconName, true);
		}

		/// <summary>
		/// A ".ico" file is loaded as is. Any other image found is converted through a GDI+ bitmap
		/// handle. The method returns null when no file is found.
		/// </summary>
		public static Icon LoadIcon(string moduleName, string iconName, bool small)
		{
			string text = ExtensionLoader.FindIconPath(moduleName, iconName, small, true);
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
						// Only non-PNG images (BMP here) get this step: that single RGB color
						// becomes transparent, since such bitmaps carry no alpha channel.
						bitmap.MakeTransparent(Color.FromArgb(212, 208, 200));
					}
					IntPtr hicon = bitmap.GetHicon();
					return Icon.FromHandle(hicon);
				}
			}
			return null;
		}

		/// <summary>
		/// With checkExtensionIcon set, an Extension.ico in the DATA folder and then the EXTENSION
		/// folder wins outright. After that, suffixes are built from most to least specific.
		/// Example: small with iconName "run" gives _run_small.png, _run_small.bmp, _small.png,
		/// _small.bmp, _run.png, _run.bmp, .png, .bmp. Without small, only the last four are used.
		/// The method returns null if no candidate exists.
		/// </summary>
		public static string FindIconPath(string moduleName, string iconName, bool small, bool checkExtensionIcon)
		{
			REXEnvironment rexenvironment = new REXEnvironment(EngineLocator.GetColumnConnectionEngineName());
			string path;
			if (checkExtensionIcon)
			{
				path = rexenvironment.GetModulePath(REXEnvironment.PathType.DATA, moduleName) + "\\Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
				// The EXTENSION path is joined with no separator, unlike the DATA path above,
				// which adds "\\".
				path = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName) + "Extension.ico";
				if (File.Exists(path))
				{
					return path;
				}
			}
			string[] extensions = new string[]
			{
				".png",
				".bmp"
			};
			List<string> suffixes = new List<string>();
			if (small)
			{
				if (!string.IsNullOrEmpty(iconName))
				{
					foreach (string extension in extensions)
					{
						suffixes.Add(string.Concat(new string[]
						{
							"_",
							iconName,
							"_small",
							extension
						}));
					}
				}
				foreach (string extension in extensions)
				{
					suffixes.Add("_small" + extension);
				}
			}
			if (!string.IsNullOrEmpty(iconName))
			{
				foreach (string extension in extensions)
				{
					suffixes.Add("_" + iconName + extension);
				}
			}
			foreach (string extension in extensions)
			{
				suffixes.Add(extension);
			}
			// Each suffix is tried in four places before the next suffix: "REX" in DATA, "REX" in
			// EXTENSION, the module name in DATA, then the module name in EXTENSION. So a more
			// specific suffix in any folder beats a less specific one in any folder.
			foreach (string suffix in suffixes)
			{
				path = rexenvironment.GetModulePath(REXEnvironment.PathType.DATA, moduleName) + "\\REX" + suffix;
				if (!File.Exists(path))
				{
					path = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName) + "REX" + suffix;
				}
				if (!File.Exists(path))
				{
					path = rexenvironment.GetModulePath(REXEnvironment.PathType.DATA, moduleName) + "\\" + moduleName + suffix;
				}
				if (!File.Exists(path))
				{
					path = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName) + moduleName + suffix;
				}
				if (File.Exists(path))
				{
					return path;
				}
			}
			return null;
		}

		/// <summary>
		/// The result is null when the dll is absent. The Version constructor throws if
		/// ProductVersion is null or not in "a.b[.c[.d]]" numeric form, for example "1.2 beta".
		/// </summary>
		public static Version GetModuleVersion(string moduleName)
		{
			REXEnvironment rexenvironment = new REXEnvironment(EngineLocator.GetColumnConnectionEngineName());
			string text = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName) + moduleName + ".dll";
			Version result = null;
			if (File.Exists(text))
			{
				FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(text);
				result = new Version(versionInfo.ProductVersion);
			}
			return result;
		}

		/// <summary>
		/// Builds the same dll path as LoadApplicationInstance, but from an environment the caller
		/// supplies.
		/// </summary>
		public static string GetAssemblyPath(REXEnvironment environment, string moduleName)
		{
			string modulePath = environment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName);
			return modulePath + moduleName + ".dll";
		}

		public static REXApplicationInstance LoadApplication(string moduleName)
		{
			return ExtensionLoader.LoadApplicationInstance(moduleName, moduleName);
		}

		/// <summary>
		/// The type loaded is "REX.&lt;applicationName&gt;.Application" from the module's dll.
		/// LoadApplication passes the module name for both arguments. The method returns null when
		/// the dll is missing or LoadExtension reports failure.
		/// </summary>
		public static REXApplicationInstance LoadApplicationInstance(string moduleName, string applicationName)
		{
			REXEnvironment rexenvironment = new REXEnvironment(EngineLocator.GetColumnConnectionEngineName());
			string modulePath = rexenvironment.GetModulePath(REXEnvironment.PathType.EXTENSION, moduleName);
			string text = modulePath + moduleName + ".dll";
			if (File.Exists(text))
			{
				// The module folder is added to the resolver's extra search paths before loading,
				// so assemblies next to the dll can be found. The Contains check keeps repeated
				// loads from adding duplicates. The path stays registered even if LoadExtension
				// then fails.
				if (!App.Resolving.AssemblyResolver.extraSearchPaths.Contains(modulePath))
				{
					App.Resolving.AssemblyResolver.extraSearchPaths.Add(modulePath);
				}
				REXApplicationInstance rexapplicationInstance = new REXApplicationInstance();
				if (rexapplicationInstance.LoadExtension(text, "REX." + applicationName + ".Application"))
				{
					return rexapplicationInstance;
				}
				return null;
			}
			else
			{
				return null;
			}
		}

		/// <summary>
		/// The version each referenced common, controls or math assembly was built against is
		/// compared with the version the application reports. The first outdated library ends the
		/// loop, so at most one library entry is added to outdated. outdated may be null. An
		/// application assembly with no references counts as up to date.
		/// </summary>
		public static bool CheckReferencedVersions(REXApplication application, REXContext context, ref List<string> outdated, bool showMessage)
		{
			AssemblyName[] referencedAssemblies = application.GetType().Assembly.GetReferencedAssemblies();
			if (referencedAssemblies != null && referencedAssemblies.Length > 0)
			{
				// Each GetVersion string must parse as a Version, or the constructor throws before
				// any comparison.
				Version commonVersion = new Version(application.GetVersion(REXVersionType.COMMON));
				Version controlsVersion = new Version(application.GetVersion(REXVersionType.CONTROLS));
				Version mathVersion = new Version(application.GetVersion(REXVersionType.MATH));
				Version runtimeVersion = new Version(application.GetVersion(REXVersionType.RUNTIME));
				bool upToDate = true;
				foreach (AssemblyName assemblyName in referencedAssemblies)
				{
					// Matching is by lowercase substring, so any referenced name containing the
					// library name is compared.
					string lowerName = assemblyName.Name.ToLower();
					if (lowerName.Contains("autodesk.rex.common") && assemblyName.Version < commonVersion)
					{
						if (outdated != null)
						{
							outdated.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.controls") && assemblyName.Version < controlsVersion)
					{
						if (outdated != null)
						{
							outdated.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
					if (lowerName.Contains("autodesk.rex.math") && assemblyName.Version < mathVersion)
					{
						if (outdated != null)
						{
							outdated.Add(assemblyName.FullName);
						}
						upToDate = false;
						break;
					}
				}
				// The engine system and preferences assemblies are both checked against the
				// runtime commonVersion even after an earlier failure.
				if (context.Engine.System.GetType().Assembly.GetName().Version < runtimeVersion)
				{
					if (outdated != null)
					{
						outdated.Add(context.Engine.System.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				if (context.Engine.Preferences.GetType().Assembly.GetName().Version < runtimeVersion)
				{
					if (outdated != null)
					{
						outdated.Add(context.Engine.Preferences.GetType().Assembly.GetName().FullName);
					}
					upToDate = false;
				}
				// A missing REX_VersionInfo text suppresses the dialog, but the method still
				// returns false.
				if (showMessage && !upToDate)
				{
					string message = application.GetText("REX_VersionInfo");
					if (message != null)
					{
						// %vern becomes the module commonVersion and %verc the assembly commonVersion, and the
						// escaped "\n" becomes a real newline.
						message = message.Replace("%vern", application.GetVersion(REXVersionType.MODULE));
						message = message.Replace("%verc", Versioning.VersionFormatter.FormatVersion(application.GetType().Assembly.GetName().Version, true));
						message = message.Replace("\\n", "\n");
						MessageBox.Show(context.Control.Parent, message, application.GetText("REX_ModuleDescription"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
				return upToDate;
			}
			return true;
		}

		/// <summary>
		/// Settings are looked up by the product type's name. When no entry exists, the context
		/// counts as supported. An entry marked unsupported fails. Otherwise, a non-empty
		/// MinVersion is compared when the product version is known. Example: MinVersion "2.0"
		/// against product version 1.5 gives supported false and tooOld true.
		/// </summary>
		public static bool CheckContextSupport(REXApplication application, REXContext context, bool showMessage)
		{
			bool supported = true;
			bool tooOld = false;
			REXExtensionSettingsContext settingsContext = application.GetExtension().GetSettings().FindContext(context.Product.Type.ToString());
			if (settingsContext != null)
			{
				if (!settingsContext.Supported)
				{
					supported = false;
				}
				else if (settingsContext.MinVersion != "" && context.Product.Version != null)
				{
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
				// The too-old case uses the bad-version text, with %verp replaced by the minimum
				// and %vere by the product version. Every other unsupported case uses the generic
				// not-supported text. When a text is missing, no dialog is shown.
				if (tooOld)
				{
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
