/*
 * Gives an extension access to an RCAD host reached through automation objects. Initialize creates
 * a COM-based engine only when the context product is the RCAD interface and the host object is
 * COM or absent. Create, Update, Destroy and Event then forward to that engine, returning true
 * when none exists. The Connect variants locate an installation, build a launch string and attach
 * through ArexApplication under the configured connection name, keeping the returned root object
 * in RCADRootObj. RCad and AutoCAD read host objects from that root or from the context product's
 * object map, and the connected state is derived from the stored objects.
 */
using System;
using Logging;
using System.Collections.Generic;
using Autodesk.REX.Common;
using System.IO;
using Microsoft.Win32;
using App.Config;
using ArexAutomation;
using AutodeskRegistry;
using RexConfiguration;
using UnitsControl;

namespace REX.Common
{
    public class REXRCADAccess: IREXExtensionAccess, IREXExtensionAccess2, IREXThisExtension
    {
        internal bool connectionFlag;
        private REXExtension ExtensionVal;
        private object DotCadVal = null;
        private IREXExtensionAccess2 RCADAccessEngine = null;
        private REXApplication AppVal;
        /// <summary>
        /// Read from the extension configuration when the instance is built; the RCadConnectionName
        /// setter can replace it before connecting.
        /// </summary>
        private string RCadConnectionNameVal = ExtensionsConfig.GetSolradexConnection();
        private string ConnectString;
        /// <summary>
        /// Wraps the host's root automation object; a null Object inside it means no root has been
        /// obtained yet.
        /// </summary>
        COMObject RCADRootObj = new COMObject();

        public REXRCADAccess(REXApplication App)
        {
            AppVal = App;
        }

        /// <summary>
        /// True when no RCad host object is found or when the one found is a COM object. Reading
        /// RCad may adopt a root object from the context as a side effect.
        /// </summary>
        public bool IsCOMObject
        {
            get
            {
                return (AppVal.GetExtension().RCAD.RCad == null) || (AppVal.GetExtension().RCAD.RCad.GetType().IsCOMObject == true);
            }
        }

        /// <summary>
        /// Must run before the lifecycle methods, since it binds ThisExtension and chooses the
        /// engine. For any product other than the RCAD interface the engine stays null, so the
        /// other methods return their defaults.
        /// </summary>
        public void Initialize()
        {
            ExtensionVal = AppVal.ThisExtension;
            if (AppVal.Context2.Product.Type == REXInterfaceType.RCADInterface)
            {
                if (IsCOMObject == true)
                {
                    RCADAccessEngine = new REXASDCOMAccess(this);

                }
                if (RCADAccessEngine != null)
                {
                    RCADAccessEngine.Initialize();
                }
            }
        }

        /// <summary>
        /// Units setup runs before the engine's own Create; an exception from either is logged and
        /// turned into false.
        /// </summary>
        public bool Create()
        {
            try
            {
                REXExtension RobExt = AppVal.GetExtension();
                if (AppVal.Context2.Product.Type == REXInterfaceType.RCADInterface)
                {

                    new UnitsControlExtension(RobExt).Setup();
                }
                if (RCADAccessEngine != null)
                {

                    return RCADAccessEngine.Create();
                }
            }
            catch (Exception Exc)
            {
                Logger.BeginEntry("");
                Logger.Log(Logger.LogSeverity.Error, "Error create REXRobotAccess!", Exc);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Uses the same order as Create, but exceptions are not caught here.
        /// </summary>
        public void Update()
        {
            REXExtension robExt = AppVal.GetExtension();
            if (AppVal.Context2.Product.Type == REXInterfaceType.RCADInterface)
            {
                new UnitsControlExtension(robExt).Update();
            }
            if (RCADAccessEngine != null)
            {
                RCADAccessEngine.Update();
            }
        }

        public bool Destroy()
        {
            if (RCADAccessEngine != null)
            {
                return RCADAccessEngine.Destroy();
            }
            return true;
        }

        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            if (RCADAccessEngine != null)
            {
                return RCADAccessEngine.Event(Ev);
            }
            return true;
        }

        /// <summary>
        /// Attempts a connection only when no root or DotCad object is held, then returns whether a
        /// root object is stored.
        /// </summary>
        public bool Connect(string Arguments)
        {
            if (FlagConnected == false)
            {
                ArexApplication mgr = new ArexApplication();
                ConnectString = Arguments;
                bool Failed = false;
                try
                {
                    // An existing root object is reused, so only the probe below runs on it.
                    if (RCADRootObj.Object == null)
                    {
                        mgr.SetLanguage(AppVal.Context2.Control.Language);
                        RCADRootObj.Object = mgr.Connect(RCadConnectionName, Arguments);
                    }

                    // Both values are discarded. Reading them calls GetRcad and GetAutoCAD on the
                    // root, so a connection that does not answer throws and triggers the retry.
                    object RCadObj = RCad;
                    object AutoCADObj = AutoCAD;
                }
                catch (Exception)
                {
                    Failed = true;
                }
                finally
                {
                    // The retry unregisters the connection name and connects once more. It runs
                    // outside the try, so a second failure propagates to the caller.
                    if (Failed == true)
                    {
                        mgr.UnregisterObject(RCadConnectionName);
                        mgr.SetLanguage(AppVal.Context2.Control.Language);
                        RCADRootObj.Object = mgr.Connect(RCadConnectionName, Arguments);
                    }
                }

            }
            return RCADRootObj.Object != null;
        }

        public void BreakConnecting()
        {
            ArexApplication mgr = new ArexApplication();
            mgr.BreakExecution();
        }

        /// <summary>
        /// Asks the automation manager for an object registered under the connection name,
        /// regardless of RCADRootObj; any exception counts as not connected.
        /// </summary>
        public bool Connected()
        {
                
            ArexApplication mgr = new ArexApplication();
            try
            {
                object obj = mgr.GetObject(RCadConnectionName);
                if (obj != null)
                    return true;
            }
            catch (Exception)
            {

            }
            return false;
        }

        
        /// <summary>
        /// Shorthand for the four-argument overload with IPC false.
        /// </summary>
        public bool Connect(string RCADType, string Template, string RCADVer)
        {
            return Connect(RCADType, Template, RCADVer, false);
        }

        /// <summary>
        /// Tries each version name in list order, reading PATHCFG under that version's Directories
        /// key in HKLM. It returns the first value naming an existing directory, or null; a missing
        /// value fails Directory.Exists and is skipped. For names A and B where only B's path
        /// exists on disk, B's path is returned.
        /// </summary>
        public string FindRCADTemplatePath(List<string> RCADVersionNames)
        {
            foreach (string RCADVersionName in RCADVersionNames)
            {
                string RCADPathCFG = "";
                RegistryKey reg = Microsoft.Win32.Registry.LocalMachine;
                if (reg != null)
                {
                    RegistryKey reg2 = reg.OpenSubKey("SOFTWARE\\Autodesk\\Structural\\SOLRADEX\\RBCT\\" + RCADVersionName + "\\Directories");
                    if (reg2 != null)
                    {
                        RCADPathCFG = (string)reg2.GetValue("PATHCFG");
                        if (Directory.Exists(RCADPathCFG))
                            return RCADPathCFG;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Version is lowercased first and is overwritten only on a match, which is the first
        /// listed version whose AutoCAD location exists on disk. With no match it returns false,
        /// and Version keeps the lowercased input.
        /// </summary>
        public bool VerifyRCADVersion(ref string Version, List<string> RCADVersions)
        {
            Version = Version.ToLower();
            foreach (string Ver in RCADVersions)
            {
                string AcadPath = GetCurrentAcadPath(Ver);
                if (Directory.Exists(AcadPath))
                {
                    Version = Ver;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Resolves the location through the install locator, using the platform taken from the
        /// extension configuration.
        /// </summary>
        public string GetCurrentAcadPath(string Version)
        {
            return AutodeskInstallLocator.FindAcadLocation(Version, ExtensionsConfig.GetSolradexPlatform());
        }

        public string GetCurrentSOLRADEXPath()
        {
            return AutodeskInstallLocator.FindPathBin(ExtensionsConfig.GetVersionName());
        }

        /// <summary>
        /// Falls back in order: the requested version, then the configured versions, then the SOLRADEX
        /// bin path. Returns false if no existing directory is found, and always returns false when
        /// IPC is true.
        /// </summary>
        public bool Connect(string RCADType, string Template, string RCADVer, bool IPC)
        {
            string AcadPath = GetCurrentAcadPath(RCADVer);
            if (string.IsNullOrEmpty(AcadPath) || !Directory.Exists(AcadPath))
                AcadPath = GetCurrentAcadPath(ExtensionsConfig.GetSolradexVersions());
            if (string.IsNullOrEmpty(AcadPath) || !Directory.Exists(AcadPath))
                AcadPath = GetCurrentSOLRADEXPath();
            if (string.IsNullOrEmpty(AcadPath) || Directory.Exists(AcadPath) == false)
                return false;
            List<string> Args = new List<string>();
            // Removes a trailing backslash so the same path can serve as the last tab-separated
            // field of the connection string.
            if (AcadPath.EndsWith("\\"))
                AcadPath = AcadPath.Substring(0, AcadPath.Length - 1);
            // For a folder "...\Inst\" with an empty template, ArgStr becomes /ld
            // "...\Inst\SOLRADEX.arx" /p "AutoCAD Structural Detailing". The string passed on is
            // then the Acad.exe path, a tab, ArgStr, a tab and the trimmed folder.
            Args.Add("/ld \"" + Path.Combine(AcadPath, "SOLRADEX.arx") + "\"");
            if (Template != "")
                Args.Add("/t \"" + Template + "\"");
            Args.Add("/p \"AutoCAD Structural Detailing\"");
            string ArgStr = string.Join(" ", Args.ToArray());
            if(IPC==false)
            return Connect(Path.Combine(AcadPath, "Acad.exe") + "\t" + ArgStr + "\t" + AcadPath);
            return false;
        }

        /// <summary>
        /// These three shorthands pass an empty template and use the service name from RexConstants
        /// as the version to look up first.
        /// </summary>
        public bool ConnectRBCS()
        {
            return Connect("rbcs", "", RexConstants.GetServiceName());
        }

        public bool ConnectRBCX()
        {
            return Connect("rbcx", "", RexConstants.GetServiceName());
        }

        public bool ConnectRBCR()
        {
            return Connect("rbcr", "", RexConstants.GetServiceName());
        }



        public object DotAutoCAD
        {
            get
            {
                return null;
            }
        }

        public object DotRCad
        {
            get
            {
                return null;
            }
        }

        public object DotCad
        {
            get
            {
                if (DotCadVal != null)
                    return DotCadVal;
                return null;
            }
        }

        /// <summary>
        /// When connected, this asks the root for GetRcad. Otherwise an "RCadRoot" context entry is
        /// adopted as the root, which also makes FlagConnected true for later calls. Failing that,
        /// an "RCad" entry is returned as is; with neither, the result is null.
        /// </summary>
        public object RCad
        {
            get
            {
                if (FlagConnected)
                {
                    return RCADRootObj.Invoke("GetRcad");
                }
                object ProdObj = null;
                if (AppVal.ContextProduct2.Objects.TryGetValue("RCadRoot", out ProdObj))
                {
                    RCADRootObj.Object = ProdObj;
                    return RCADRootObj.Invoke("GetRcad");
                }
                else if (AppVal.ContextProduct2.Objects.TryGetValue("RCad", out ProdObj))
                {
                    return ProdObj;
                }
                else
                    return null;
            }
        }
        /// <summary>
        /// Mirrors RCad, calling GetAutoCAD on the root and falling back to the "RCadACad" context
        /// entry.
        /// </summary>
        public object AutoCAD
        {
            get
            {
                if (FlagConnected)
                {
                    return RCADRootObj.Invoke("GetAutoCAD");
                }
                object ProdObj = null;
                if (AppVal.ContextProduct2.Objects.TryGetValue("RCadRoot", out ProdObj))
                {
                    RCADRootObj.Object = ProdObj;
                    return RCADRootObj.Invoke("GetAutoCAD");
                }
                else if (AppVal.ContextProduct2.Objects.TryGetValue("RCadACad", out ProdObj))
                {
                    return ProdObj;
                }
                else
                    return null;
            }
        }

        public string RCadConnectionName
        {
            get
            {
                return RCadConnectionNameVal;
            }
            set
            {
                RCadConnectionNameVal = value;
            }
        }

        private bool FlagConnected
        {
            get
            {
                // Because && binds tighter than ||, this is true when the wrapper holds an object
                // or when DotCadVal is set.
                return RCADRootObj != null && RCADRootObj.Object != null || DotCadVal != null;
            }
        }

        public REXExtension ThisExtension
        {
            get
            {
                return ExtensionVal;
            }
            set
            {
                ExtensionVal = value;
            }
        }

        public REXApplication ThisApplication
        {
            get
            {
                return AppVal;
            }
        }

        public REXContext ThisContext
        {
            get
            {
                return AppVal.Context2;
            }
        }
    }
}
