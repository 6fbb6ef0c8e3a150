/*
 * Resolves assemblies the runtime cannot find by probing the product's install folders. Initialize
 * subscribes OnAssemblyResolve to the current AppDomain's AssemblyResolve event. That handler
 * calls REXAssemblyResolve with the dedicated version name and this assembly. AdditionalDllPaths
 * lets callers add folders, which must be in place before a resolve needs them.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.IO;

namespace REX.Common
{
    public class REXSharedAssemblies
    {
        static public List<string> AdditionalDllPaths;

        static REXSharedAssemblies()
        {
            AdditionalDllPaths = new List<string>();
        }

        static public void Initialize()
        {
            AppDomain currentDomain = AppDomain.CurrentDomain;
            currentDomain.AssemblyResolve += new ResolveEventHandler (OnAssemblyResolve );
        }

        static public Assembly REXAssemblyResolve(object sender, ResolveEventArgs args, string VersionName, Assembly ExecutingAssembly)
        {
            Autodesk.REX.Common.REXEnvironment env = new Autodesk.REX.Common.REXEnvironment(VersionName);
            string installPath = env.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Application);

            if (Directory.Exists(installPath))
            {
                //returns when looking for the current assembly -> otherwise only a pointer
                if (args.Name == ExecutingAssembly.GetName().FullName)
                {
                    return ExecutingAssembly;
                }

                string fname = "";
                // Folders are probed in the order added: the Shared module paths, Assemblies,
                // AssemblyCache, this assembly's folder, AdditionalDllPaths, each subfolder of
                // Shared, then the install path itself.
                List<string> binPathes = new List<string>();
                string[] extensions = {
                                      ".dll",
                                      ".exe"
                                  };
                binPathes.Add(env.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Application, "Shared"));
                binPathes.Add(env.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Application, "Shared.SOLRADEX"));
                binPathes.Add(env.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Application, "Shared.Robot"));
                binPathes.Add(env.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Application, "Shared.Revit"));
                binPathes.Add( Path.Combine(installPath, "Assemblies"));
                binPathes.Add(Path.Combine(installPath, "AssemblyCache"));
                binPathes.Add(Path.GetDirectoryName(ExecutingAssembly.Location));
                binPathes.AddRange(AdditionalDllPaths);
                binPathes.AddRange(Directory.GetDirectories(env.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Application, "Shared")));
                binPathes.Add(env.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Application));

                foreach (string file in binPathes)
                {
                    foreach (string MustBeDll in extensions)
                    {
                        if (args.Name.IndexOf(",") > -1)
                        {
                            fname = args.Name.Substring(0, args.Name.IndexOf(",")) + MustBeDll;
                        }
                        else {
                            fname = args.Name + MustBeDll;
                        }


                        fname = Autodesk.REX.Common.REXEnvironment.LocateModuleX86X64(Path.Combine(file, fname));


                        if (File.Exists(fname))
                        {
                            try
                            {
                                // The first existing candidate that loads is returned. A load
                                // failure abandons the remaining extensions in that folder and
                                // moves on to the next folder.
                                Assembly parentAssembly = Assembly.LoadFrom(fname);
                                return parentAssembly;
                            }
                            catch
                            {
                                break;
                            }
                        }
                    }
                }
            }

            // Reached when the install path is missing or no candidate loaded. Set calls Init,
            // which resets the shared logger's level to ERROR and its format to the default before
            // the error is written. Returning null tells the runtime that resolution failed.
            REXLogger.Set(REXLogger.LOG_ENGINE);
            REXLogger.Log(REXLogger.Level.ERROR, "Referenced assembly not found!:" + args.Name);

            return null;
        }

        static private Assembly OnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            // Uses REXConst.ENG_DedicatedVersionName to locate the install, and passes this
            // assembly so that a request for it is answered directly.
            return REXAssemblyResolve(sender, args, REXConst.ENG_DedicatedVersionName, Assembly.GetExecutingAssembly());
        }

    }
}
