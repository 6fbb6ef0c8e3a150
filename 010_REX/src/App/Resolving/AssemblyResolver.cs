/*
 * Supplies missing assemblies to the current application domain by searching a fixed list of
 * module folders. RegisterResolver subscribes OnAssemblyResolve to the domain's AssemblyResolve
 * event. Each failed load then reaches ResolveAssembly with the value from
 * RexConstants.GetServiceName and the executing assembly. Folders added to the shared
 * extraSearchPaths list before a resolve are searched after the built-in ones.
 */
using System;
using System.Collections.Generic;

namespace App.Resolving
{
    class AssemblyResolver
    {
        /// <summary>
        /// This list is public and static, so any code may append folders. It is read on every
        /// resolve, after the module, Assemblies, AssemblyCache and own-directory entries.
        /// </summary>
        public static List<string> extraSearchPaths = new List<string>();

        public static void RegisterResolver()
        {
            AppDomain dom = AppDomain.CurrentDomain;
            dom.AssemblyResolve += new ResolveEventHandler(OnAssemblyResolve);
        }

        public static System.Reflection.Assembly ResolveAssembly(object sender, ResolveEventArgs args, string executingAssemblyLocation, System.Reflection.Assembly thisAssembly)
        {
            Autodesk.REX.Common.REXEnvironment re = new Autodesk.REX.Common.REXEnvironment(executingAssemblyLocation);
            string modulePath = re.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Module);
            // When the module folder does not exist, no search happens and the request goes
            // straight to the error log and a null result.
            if (System.IO.Directory.Exists(modulePath))
            {
                // A request for this very assembly is answered directly, without any file search.
                if (args.Name == thisAssembly.GetName().FullName)
                    return thisAssembly;
                string candidatePath = "";
                List<string> searchPaths = new List<string>();
                string[] extensions = new string[] { ".dll", ".exe" };

                searchPaths.Add(re.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Module, "Shared"));
                searchPaths.Add(re.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Module, "Shared.SOLRADEX"));
                searchPaths.Add(re.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Module, "Shared.Robot"));
                searchPaths.Add(re.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Module, "Shared.Revit"));
                searchPaths.Add(System.IO.Path.Combine(modulePath, "Assemblies"));
                searchPaths.Add(System.IO.Path.Combine(modulePath, "AssemblyCache"));
                searchPaths.Add(System.IO.Path.GetDirectoryName(thisAssembly.Location));
                searchPaths.AddRange(extraSearchPaths);
                // Every subfolder of the shared module folder is searched, when that folder exists.
                string sharedPath = re.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Module, "Shared");
                if (System.IO.Directory.Exists(sharedPath))
                    searchPaths.AddRange(System.IO.Directory.GetDirectories(sharedPath));
                searchPaths.Add(re.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Module));
                foreach (string directory in searchPaths)
                {
                    foreach (string extension in extensions)
                    {
                        string fileName;
                        if (args.Name.IndexOf(",") > -1)
                        {
                            fileName = args.Name.Substring(0, args.Name.IndexOf(",")) + extension;
                        }
                        else
                        {
                            fileName = args.Name + extension;
                        }
                        candidatePath = Autodesk.REX.Common.REXEnvironment.LocateModuleX86X64(System.IO.Path.Combine(directory, fileName));
                        // The first existing candidate in list order wins, with .dll tried before
                        // .exe within each folder.
                        if (System.IO.File.Exists(candidatePath))
                        {
                            try
                            {
                                return System.Reflection.Assembly.LoadFrom(candidatePath);
                            }
                            catch
                            {
                                // A load failure exits only the extension loop. The search then
                                // continues with the next folder and does not try .exe in this
                                // one.
                                break;
                            }
                        }
                    }
                }
            }
            global::Logging.Logger.SetSource("Engine");
            global::Logging.Logger.Write(global::Logging.Logger.LogSeverity.Error, "Referenced assembly not found!:" + args.Name);
            // Returning null tells the runtime that this handler could not resolve the assembly.
            return null;
        }

        private static System.Reflection.Assembly OnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            return ResolveAssembly(sender, args, RexConfiguration.RexConstants.GetServiceName(), System.Reflection.Assembly.GetExecutingAssembly());
        }
    }
}
