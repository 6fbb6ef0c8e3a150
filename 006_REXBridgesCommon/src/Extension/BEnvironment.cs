using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Autodesk.REX.Common;
using REX.Common;

namespace REX.Bridges.Common.Extension
{
  public abstract class BEnvironment
  {
    #region Ctors

    // Prevents the class from being instantiated without derivation
    protected BEnvironment()
    {

    }

    static BEnvironment()
    {
      AppDomain.CurrentDomain.AssemblyResolve += AssemblyResolve;
    }

    #endregion Ctors

    #region AssemblyResolve event handler

    static Assembly AssemblyResolve(
      object sender,
      ResolveEventArgs e)
    {
      var assemblyFullname = e.Name;

      Assembly result = Resolve(assemblyFullname);

      return result;
    }

    #endregion AssemblyResolve event handler

    #region ThisEnvironment public static readonly property

    public static REXEnvironment ThisEnvironment
    {
      get
      {
        if (_mThisEnvironment == null)
          _mThisEnvironment = new
            Autodesk.REX.Common.REXEnvironment("2011");
        return _mThisEnvironment;
      }
    }

    #endregion ThisEnvironment public static readonly property

    #region Public static methods

    /// <summary>
    /// Finds the assembly with the exact assemblyFullname, then
    /// the assembly with the assemlyName Name if exists.
    /// </summary>
    /// <returns>Resolved assembly.</returns>
    public static Assembly Resolve(string fullName)
    {
      var appDomain = AppDomain.CurrentDomain;
      var loadedAssemblies = appDomain.GetAssemblies();
      foreach (var currentAssembly in loadedAssemblies)
      {
        if (currentAssembly.FullName == fullName)
        {

          return currentAssembly;
        }
      }

      var assemblyName = new AssemblyName(fullName);

      var directory =
        Path.Combine(
          ThisEnvironment.
            GetModulePath(
            REXEnvironment.PathType.Resource,
            assemblyName.Name),
          assemblyName.Name + ".dll");

      Assembly result = null;
      if (File.Exists(directory))
      {
        result = Assembly.LoadFile(directory);
      }

      return result;
    }

    /// <summary>
    /// This methods searches for all bridge classes that are installed -
    /// that is, they are placed to all ApplicationPlugins folders. Therefore
    /// we need to go through all folder in ApplicationPlugins folder.
    /// Due to this, we load each class in a partial application domain in
    /// order not to load all assemblies that could be optionaly installed 
    /// (no matter whether there are actually loaded).
    /// </summary>
    /// <returns>The list of classes of bridge types.</returns>
    public static IList<string> GetBridgeClasses()
    {
      var result = new List<string>();

      var appPlugPaths = new List<string>();

      var currentPath = PlugInsRoot();
      appPlugPaths.Add(currentPath);

      var domain = AppDomain.CreateDomain("TempDomain");
      // Load assemblies for each folder and add it to the list...


      foreach (var appPlugPath in appPlugPaths)
      {
        var directories = Directory.GetDirectories(appPlugPath);
        foreach (var directory in directories)
        {
          var dllName = Path.GetFileName(directory);
          var path = Path.Combine(directory, dllName + ".dll");
          if (File.Exists(path))
          {
            try
            {
              var assemblyName = AssemblyName.GetAssemblyName(path);
              var assm = domain.Load(assemblyName);
              var attributes = assm.GetCustomAttributes(false);
              foreach (var attribuute in attributes)
              {
                var attr = attribuute as BridgeClassAttribute;
                if (attr != null)
                {
                  bool isLoaded = false;
                  var assemblies = AppDomain.CurrentDomain.GetAssemblies();
                  foreach (var v in assemblies)
                  {
                    if (v.FullName == assm.FullName)
                    {
                      isLoaded = true;
                      break;
                    }
                  }
                  if (!isLoaded)
                    Assembly.LoadFrom(path);
                  if (!result.Contains(dllName))
                    result.Add(dllName);
                }
              }
            }
            catch (Exception e)
            {
              e.GetType();
            }
          }
        }
      }

      AppDomain.Unload(domain);

      #region Load standard extensions

      foreach (var bridgeClass in result)
      {

        REXAccessibility.LoadStandardExtension(bridgeClass);

      }

      #endregion Load standard extensions

      return result.AsReadOnly();
    }

    public static void LoabrinoZaAssemblies()
    {
      var files = new List<string>(GetBridgeClasses());

      #region Unload not to load DLLs

      var loadedAss = AppDomain.CurrentDomain.GetAssemblies();
      foreach (var ass in loadedAss)
      {
        var name = ass.GetName().Name;

        var fileName = string.Empty;
        foreach (var file in files)
        {
          var temp = file;
          if (name == temp)
          {
            fileName = file;

            break;
          }
        }
        if (!string.IsNullOrEmpty(fileName))
          files.Remove(fileName);
      }

      #endregion Unload not to load DLLs

      // The entries are the plug-in folders' names; each one's file is loaded from its folder,
      // where GetBridgeClasses found it.
      var currentPath = PlugInsRoot();
      foreach (var file in files)
        Assembly.LoadFile(Path.Combine(Path.Combine(currentPath, file), file + ".dll"));
      return;
    }

    /// <summary>The folder of the plug-in folders: the one two above this library's.</summary>
    private static string PlugInsRoot()
    {
      return
        Path.GetDirectoryName(
          Path.GetDirectoryName(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)));
    }

    #endregion Public static methods

    #region Private readonly fields

    static REXEnvironment _mThisEnvironment;

    #endregion Private readonly fields
  }
}
