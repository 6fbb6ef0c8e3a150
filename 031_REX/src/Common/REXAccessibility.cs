/*
 * Finds and reads files that belong to installed REX modules: resource strings, icons and images,
 * version numbers, and the module DLL itself for loading as an extension. Folders come from a
 * REXEnvironment built from ENG_DedicatedVersionName, except in GetStandardExtensionFullPath,
 * which takes one from the caller. Files are then probed in a fixed order inside those folders.
 * Missing files and failed assembly loads give null or empty results.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REXAPI = Autodesk.REX.Common;
using Microsoft.Win32;
using System.Drawing;
using System.IO;
using System.Diagnostics;

namespace REX.Common
{
    /// <summary>
    /// Utility class that provides methods for handling access shared REX modules.
    /// </summary>
    public static class REXAccessibility
    {
        /// <summary>
        /// Get module string from resource.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <param name="ResourceNamespace">Name of resource namespace.</param>
        /// <param name="StringName">String name.</param>
        /// <returns>Found string.</returns>
        public static string GetModuleString(string ModuleName, string ResourceNamespace, string StringName)
        {
            // Tries the culture-specific resources DLL first. It falls back to the module DLL's
            // neutral resources only when that gives null or empty, so a translated string wins
            // over the built-in one.
            string res = GetModuleString(ModuleName, ResourceNamespace, StringName, true);
            if (string.IsNullOrEmpty(res))
            {
                res = GetModuleString(ModuleName, ResourceNamespace, StringName, false);
            }

            return res;
        }

        public static string GetModuleString(string ModuleName, string ResourceNamespace, string StringName, bool Resources)
        {
            String sNamespace = "";

            REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

            // Example for module Beam: the path is <assembly folder>\Beam.Resources.dll, or
            // <module folder>\Beam.dll when Resources is false.
            if (Resources)
            {
                sNamespace = Env.GetModulePath(REXEnvironment.PathType.Assembly, ModuleName) + "\\" + ModuleName + ".Resources.dll";
            }
            else
            {
                sNamespace = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName) + "\\" + ModuleName + ".dll";
            }

            String sString = "";

            Assembly asm = null;
            // A missing or unloadable file leaves asm null, and the method then returns the empty
            // string.
            try
            {
                asm = Assembly.LoadFile(sNamespace);
            }
            catch
            {
            }

            if (asm != null)
            {
                ResourceManager rm;

                // Only the resources DLL adds the culture to the base name. For example, Beam with
                // namespace Resources.Strings.Texts and culture text en-US gives
                // REX.Beam.Resources.Strings.Texts.en-US, while the fallback looks up
                // REX.Beam.Resources.Strings.Texts.
                if (Resources)
                {
                    rm = new ResourceManager("REX." + ModuleName + "." + ResourceNamespace + "." + Env.GetCultureInfo(), asm);
                }
                else
                {
                    rm = new ResourceManager("REX." + ModuleName + "." + ResourceNamespace, asm);
                }

                // GetString returns null for an unknown name and throws when the assembly has no
                // resources under the base name. The throw is swallowed here, which leaves the
                // empty string.
                try
                {
                    sString = rm.GetString(StringName);
                }
                catch
                {
                }

                // A new manager is created on each call, so its resource sets are released before
                // returning.
                rm.ReleaseAllResources();
            }

            return sString;
        }

        /// <summary>
        /// Get module description.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <returns>Resource string.</returns>
        public static string GetModuleDescription(string ModuleName)
        {
            // Goes through the three-argument lookup, so the culture-specific DLL is tried before
            // the module DLL.
            return GetModuleString(ModuleName, "Resources.Strings.Texts", REXConst.ENG_ResModuleDescription);
        }

        /// <summary>
        /// Determines if module is a external module.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <returns>Returns true if the module is external.</returns>
        public static bool IsExternalModule(string ModuleName)
        {
            REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

            String mRootPath = Env.GetPath(REXEnvironment.PathType.BaseCommon);
            String mPath = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName);

            // With either path empty, the module counts as internal. Otherwise the test is a
            // case-insensitive substring check: root C:\R with module path D:\X\Beam\ gives true,
            // while C:\R\Modules\Beam\ gives false.
            if (!String.IsNullOrEmpty(mRootPath) && !String.IsNullOrEmpty(mPath))
            {
                if (mPath.ToLower().IndexOf(mRootPath.ToLower()) < 0)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Get module icon.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <returns>Module icon.</returns>
        public static System.Drawing.Icon GetModuleIcon(string ModuleName)
        {
            return GetModuleIcon(ModuleName, "", true);
        }

        /// <summary>
        /// Get module icon.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <param name="ProductName">Product name.</param>
        /// <returns>Module icon.</returns>
        public static System.Drawing.Icon GetModuleIcon(string ModuleName, string ProductName)
        {
            return GetModuleIcon(ModuleName, ProductName, true);
        }

        /// <summary>
        /// Get module icon.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <param name="ProductName">Product name</param>
        /// <param name="Small">Small icon flag.</param>
        /// <returns>Module icon.</returns>
        public static System.Drawing.Icon GetModuleIcon(string ModuleName, string ProductName, bool Small)
        {
            // Asks with Icon set to true, so an Extension.ico is preferred over PNG or BMP images.
            string ImagePath = GetModuleImagePath(ModuleName, ProductName, Small, true);

            if (!String.IsNullOrEmpty(ImagePath))
            {
                string ext = Path.GetExtension(ImagePath).ToLower();
                // An .ico file loads as it is; any other format goes through a Bitmap that is
                // turned into an icon handle.
                if (ext == ".ico")
                {
                    return new System.Drawing.Icon(ImagePath);
                }
                else
                {
                    Bitmap bmp = new Bitmap(ImagePath);

                    if (bmp != null)
                    {
                        // Bitmaps other than PNG have one fixed colour made transparent; a PNG
                        // keeps its own transparency.
                        if (ext != ".png")
                        {
                            bmp.MakeTransparent(Color.FromArgb(212, 208, 200));
                        }

                        IntPtr iconHandle = bmp.GetHicon();

                        return System.Drawing.Icon.FromHandle(iconHandle);
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Get path to module image resource.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <param name="ProductName">Product name</param>
        /// <param name="Small">Small image flag.</param>
        /// <param name="Icon">Icon flag.</param>
        /// <returns>Path to module image.</returns>
        public static string GetModuleImagePath(string ModuleName, string ProductName, bool Small, bool Icon)
        {
            REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

            string sExt = "";

            // Extension.ico is looked for first, in the resources folder and then in the module
            // folder. Here and below, the module path is joined without a separator, so it is
            // expected to end with one.
            if (Icon)
            {
                sExt = Env.GetModulePath(REXEnvironment.PathType.Resources, ModuleName) + "\\Extension.ico";
                if (System.IO.File.Exists(sExt))
                {
                    return (sExt);
                }
                sExt = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName) + "Extension.ico";
                if (System.IO.File.Exists(sExt))
                {
                    return (sExt);
                }
            }

            // Candidate suffixes are tried from most to least specific. With Small true and
            // product P the order is _P_small.png, _P_small.bmp, _small.png, _small.bmp, _P.png,
            // _P.bmp, .png, .bmp. With Small false only the last four remain, or just the last two
            // when there is no product.
            string[] sFormats = { ".png", ".bmp" };
            List<string> sNames = new List<string>();

            if (Small)
            {
                // Format "_Product_small.ext"
                if (String.IsNullOrEmpty(ProductName) == false)
                {
                    foreach (string s in sFormats)
                    {
                        sNames.Add("_" + ProductName + "_small" + s);
                    }
                }

                // Format "_small.ext"
                foreach (string s in sFormats)
                {
                    sNames.Add("_small" + s);
                }
            }

            if (String.IsNullOrEmpty(ProductName) == false)
            {
                // Format "_Product.ext"
                foreach (string s in sFormats)
                {
                    sNames.Add("_" + ProductName + s);
                }
            }

            // Format ".ext"
            foreach (string s in sFormats)
            {
                sNames.Add(s);
            }

            // For each suffix, four files are probed in turn: resources\REX+suffix, module
            // REX+suffix, resources\<module>+suffix, then module <module>+suffix. The first one
            // that exists is returned, so an earlier suffix in any folder beats a later one.
            foreach (string s in sNames)
            {
                sExt = Env.GetModulePath(REXEnvironment.PathType.Resources, ModuleName) + "\\" + "REX" + s;
                if (!System.IO.File.Exists(sExt))
                {
                    sExt = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName) + "REX" + s;
                }
                if (!System.IO.File.Exists(sExt))
                {
                    sExt = Env.GetModulePath(REXEnvironment.PathType.Resources, ModuleName) + "\\" + ModuleName + s;
                }
                if (!System.IO.File.Exists(sExt))
                {
                    sExt = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName) + ModuleName + s;
                }

                if (System.IO.File.Exists(sExt))
                {
                    return (sExt);
                }
            }

            // Returns null when no candidate exists, and GetModuleIcon then returns null as well.
            return null;
        }

        /// <summary>
        /// Get module version.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        /// <returns>Version.</returns>
        public static System.Version GetModuleVersion(string ModuleName)
        {
            REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

            String ModulePath = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName) + ModuleName + ".dll";
            System.Version retVersion = null;

            // A missing DLL gives null. The Version constructor needs ProductVersion in
            // major.minor[.build[.revision]] form and throws otherwise.
            if (System.IO.File.Exists(ModulePath))
            {
                FileVersionInfo inf = FileVersionInfo.GetVersionInfo(ModulePath);

                retVersion = new Version(inf.ProductVersion);
            }

            return retVersion;
        }
        
        /// <summary>
        /// Get standard extension full path.
        /// </summary>
        /// <param name="Env">REXEnvironment.</param>
        /// <param name="Name">Module name.</param>
        public static string GetStandardExtensionFullPath(REXAPI::REXEnvironment Env, string Name)
        {
            string Extension = Env.GetModulePath(REXAPI::REXEnvironment.PathType.Module, Name);
            // Joins without a separator, like the other module-path joins in this class.
            return Extension + Name + ".dll";
        }

        /// <summary>
        /// Load standard extension.
        /// </summary>
        /// <param name="Name">Method parameter.</param>
        public static REXApplicationInstance LoadStandardExtension(string Name)
        {
            // Uses the module name as the namespace as well, so module Beam loads the type
            // REX.Beam.Application.
            return LoadStandardExtension(Name, Name);
        }

        /// <summary>
        /// Load standard extension.
        /// </summary>
        /// <param name="ModuleName">Module name.</param>
        public static REXApplicationInstance LoadStandardExtension(string ModuleName, string Namespace)
        {
            REXAPI::REXEnvironment Env = new REXAPI::REXEnvironment(REXConst.ENG_DedicatedVersionName);

            String mmPath = Env.GetModulePath(REXEnvironment.PathType.Module, ModuleName);
            String mDll = mmPath + ModuleName + ".dll";

            if (System.IO.File.Exists(mDll))
            {
                // The module folder is added to the shared extra DLL paths only once, because the
                // Contains check stops duplicates on repeated loads. The entry stays even if
                // loading then fails.
                if (!REXSharedAssemblies.AdditionalDllPaths.Contains(mmPath))
                {
                    REXSharedAssemblies.AdditionalDllPaths.Add(mmPath);
                }

                REXAPI::REXApplicationInstance a = new REXAPI::REXApplicationInstance();
                // Returns null when the DLL is missing or LoadExtension reports failure. For
                // example, ModuleName Beam with Namespace Beam.Core expects the type
                // REX.Beam.Core.Application in Beam.dll.
                if (a.LoadExtension(mDll, "REX." + Namespace + ".Application"))
                    return a;
            }

            return null;
        }

        private static bool EqualColours(System.Drawing.Color c1, System.Drawing.Color c2)
        {
            // Alpha must match exactly, and each colour channel may differ by up to 5. For
            // example, an R of 200 in c2 accepts values from 195 to 205 in c1.
            int more = 5;
            if ((c1.A == c2.A) && (c1.R >= c2.R - more && c1.R <= c2.R + more) && (c1.G >= c2.G - more && c1.G <= c2.G + more) && (c1.B >= c2.B - more && c1.B <= c2.B + more))
                return true;

            return false;
        }
    }
}
