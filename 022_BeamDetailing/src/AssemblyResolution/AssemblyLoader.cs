/*
 * Hooks the app domain's assembly-resolve event so that, when the runtime cannot find a referenced
 * assembly, a fixed list of folders is searched for a .dll or .exe named after the requested
 * assembly, and the first file that loads is returned. RegisterResolver must run before such a
 * load fails. From then on every failed lookup goes through CurrentDomain_AssemblyResolve into
 * ResolveAssembly, using the engine's product id and this assembly. ProbePaths is shared static
 * state that adds folders to that search. If the user-common root folder is missing or no
 * candidate loads, an error is logged and null is returned.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

using Autodesk.REX.Common;

namespace AssemblyResolution
{
    /// <summary>
    /// Resolves referenced assemblies from the shared module folders
    /// </summary>
    class AssemblyLoader
    {

        /// <summary>
        /// Extra folders searched after the shared module, Assemblies, AssemblyCache and
        /// own-location folders; being static, entries added before a failed load apply to every
        /// later lookup.
        /// </summary>
        public static List<string> ProbePaths = new List<string>();

        public static void RegisterResolver()
        {
            AppDomain current = AppDomain.CurrentDomain;
            // Each call adds one more handler to the current domain.
            current.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);
        }

        public static System.Reflection.Assembly ResolveAssembly(object sender, ResolveEventArgs evt, String product, System.Reflection.Assembly currentAssembly)
        {
            REXEnvironment wksEnv = new REXEnvironment(product);
            string wksRoot = wksEnv.GetPath(REXEnvironment.PathType.UserCommon);
            if (System.IO.Directory.Exists(wksRoot))
            {
                // A request for the calling assembly itself is answered with that assembly without
                // touching the disk.
                if (evt.Name == currentAssembly.GetName().FullName)
                    return currentAssembly;
                string targetLocation = string.Empty;
                List<string> pathsList = new List<string>();
                string[] extensions = { ".dll", ".exe" };
                // SHARED
                pathsList.Add(wksEnv.GetModulePath(REXEnvironment.PathType.UserCommon, "Shared"));
                pathsList.Add(wksEnv.GetModulePath(REXEnvironment.PathType.UserCommon, "Shared.SOLRADEX"));
                pathsList.Add(wksEnv.GetModulePath(REXEnvironment.PathType.UserCommon, "Shared.Robot"));
                pathsList.Add(wksEnv.GetModulePath(REXEnvironment.PathType.UserCommon, "Shared.Revit"));
                //
                pathsList.Add(System.IO.Path.Combine(wksRoot, "Assemblies"));
                pathsList.Add(System.IO.Path.Combine(wksRoot, "AssemblyCache"));
                //Path where current assembly is located!
                pathsList.Add(Path.GetDirectoryName(currentAssembly.Location));

                //Add paths of Application shared folder!
                pathsList.AddRange(AssemblyLoader.ProbePaths);

                // GetDirectories needs an existing directory, so the subfolders are listed only
                // when the Shared module folder exists.
                string sharedPath = wksEnv.GetModulePath(REXEnvironment.PathType.UserCommon, "Shared");
                if (System.IO.Directory.Exists(sharedPath))
                    pathsList.AddRange(System.IO.Directory.GetDirectories(sharedPath));

                string AppData = wksEnv.GetPath(REXEnvironment.PathType.UserCommon);
                pathsList.Add(AppData);

                // Folders are tried in the order they were added, so an earlier folder wins when
                // several hold a matching file.
                foreach (string path in pathsList)
                {
                    foreach (string ext in extensions)
                    {
                        string fullPath;
                        if (evt.Name.IndexOf(",") > -1)
                        {
                            fullPath = evt.Name.Substring(0, evt.Name.IndexOf(",")) + ext;
                        }
                        else
                        {
                            fullPath = evt.Name + ext;
                        }
                        // The combined candidate path is passed through LocateModuleX86X64, and
                        // the path it returns is the one checked and loaded.
                        targetLocation = REXEnvironment.LocateModuleX86X64(Path.Combine(path, fullPath));
                        if (System.IO.File.Exists(targetLocation))
                        {
                            try
                            {
                                Assembly assembly = Assembly.LoadFrom(targetLocation);
                                return assembly;
                            }
                            catch
                            {
                                // A load failure leaves only the extension loop, so the .exe in
                                // that folder is skipped and the search moves on to the next
                                // folder.
                                break;
                            }
                        }

                    }
                }

            }
            // Reached when the root folder does not exist or no folder yielded a loadable file;
            // returning null tells the runtime this handler could not resolve the name.
            Logging.Logger.SetSource("Engine");
            Logging.Logger.Write(Logging.Logger.LogSeverity.Error, "Referenced assembly not found!:" + evt.Name);
            return null;
        }

        /// <summary>
        /// Find the specified assembly name.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="System.ResolveEventArgs"/>
        /// instance containing the event data.</param>
        /// <returns>The resolved assembly.</returns>
        private static System.Reflection.Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            return ResolveAssembly(sender, args, EngineLocator.GetProductId(), System.Reflection.Assembly.GetExecutingAssembly());
        }


    }// class
}
