/*
 * Loads extension settings from settings.xml files in the all-user, product and user folders, in
 * that order. Each file must follow an ROXML, settings, control nesting. The control children fill
 * the Languages and UserInterface flags and append REXExtensionSettingsContext entries to one
 * shared list. Unrecognised children at the ROXML, settings and control-sibling levels go to the
 * virtual OnParse hook for subclasses. A later file overwrites the flags but only appends
 * contexts, and FindContext returns the first match, so the earliest folder's context wins.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using System.Windows.Forms;
using Autodesk.REX.Common;
using System.Runtime.InteropServices;

namespace REX.Shared.Common
{
    public class REXExtensionBaseSettings
    {
        /// <summary>
        /// Built from the context's product version name in the constructor and used to locate the
        /// three settings folders.
        /// </summary>
        private REXEnvironment Env = null;
        private REXContext Ctx = null;

        /// <summary>
        /// Overwritten by each loaded file that contains a languages element, so the last such file
        /// decides.
        /// </summary>
        public REXExtensionSettingsLanguages Languages = new REXExtensionSettingsLanguages();
        public REXExtensionSettingsUserInterface UserInterface = new REXExtensionSettingsUserInterface();
        /// <summary>
        /// Accumulates across all files and is never cleared, so loading twice lists every context
        /// twice.
        /// </summary>
        List<REXExtensionSettingsContext> ContextList = new List<REXExtensionSettingsContext>();

        public REXExtensionBaseSettings(REXContext Ctx)
        {
            this.Ctx = Ctx;
            this.Env = new REXEnvironment(Ctx.Product.VersionName);
        }

        public virtual bool LoadSettings()
        {
            return LoadContextSettings(Ctx.Extension.Name);
        }
        
		/// <summary>
		/// The &amp;&amp; chain stops at the first folder that fails, and later folders are not
		/// read. A folder without a settings file counts as success.
		/// </summary>
		public virtual bool LoadContextSettings(string CtxName)
		{
			return LoadSettings(Env.GetModulePath(REXEnvironment.PathType.EnvironmentAlluser, CtxName)) &&
				LoadSettings(Env.GetModulePath(REXEnvironment.PathType.EnvironmentProduct, CtxName)) &&
				LoadSettings(Env.GetModulePath(REXEnvironment.PathType.EnvironmentUser, CtxName));
		}

        /// <summary>
        /// An empty folder path is logged with the current stack trace and fails. A missing file
        /// succeeds. Any exception, including ones that LoadSettingsXML does not catch, is logged
        /// and gives false.
        /// </summary>
        public bool LoadSettings(string Folder)
        {
            try
            {
                // Полный путь к файлу
                string SettingsDir = Folder;
                if (SettingsDir == "")
                {
                    // Что-то не то!
                    REXLogger.Log("Bad environment!" + "\n" + System.Environment.StackTrace.ToString());
                    return false;
                }

                // Составляем полное имя файла
                string FullPath = SettingsDir + @"\settings.xml";
                // Нету файла, нету проблем
                if (!File.Exists(FullPath))
                    return true;
                
                return LoadSettingsXML(FullPath);
            }
            catch (Exception ex)
            {
                REXLogger.Log("Load settings xml data exception!", ex);
                return false;
            }
        }

        /// <summary>
        /// Compares names case-insensitively and returns the first match in load order, or null.
        /// </summary>
        public REXExtensionSettingsContext FindContext(string Name)
        {
            foreach (REXExtensionSettingsContext Ctx in ContextList)
            {
                if (Ctx.Name.ToLower() == Name.ToLower())
                    return Ctx;
            }
            return null;
        }

        /// <summary>
        /// Both Name and SubName must match case-insensitively. The first match in load order wins.
        /// </summary>
        public REXExtensionSettingsContext FindContext(string Name, string SubName)
        {
            foreach (REXExtensionSettingsContext Ctx in ContextList)
            {
                if ((Ctx.Name.ToLower() == Name.ToLower()) && (Ctx.SubName.ToLower() == SubName.ToLower()))
                    return Ctx;
            }
            return null;
        }

        public REXEnvironment GetREXEnvironment
        {
            get { return Env; }
        }

        /// <summary>
        /// Receives every node the fixed structure does not claim. Returning false makes the load
        /// report failure, but parsing continues.
        /// </summary>
        public virtual bool OnParse(XmlNode Node)
        {
            return true;
        }

        /// <summary>
        /// XmlResolver is null, so external references in the file are not fetched. Only
        /// XmlException is caught here. A structural failure returns false at once, while OnParse
        /// failures are accumulated into Result.
        /// </summary>
        protected bool LoadSettingsXML(string FullPath)
        {
            bool Result = true;
            try
            {
                // Загрузка настроек расширения
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(FullPath);

                // Рекурсивный просмотр описания с разбивкой по элементам описания - первый вариант корневого элемента
                if (xmlDoc.HasChildNodes)
                {
                    for (int i = 0; i < xmlDoc.ChildNodes.Count; i++)
                    {
                        // Корневой элемент
                        if (xmlDoc.ChildNodes[i].Name == "ROXML")
                        {
                            if (!ProcessRootNode(xmlDoc.ChildNodes[i]))
                                return false;

                            continue;
                        }
                        Result &= OnParse(xmlDoc.ChildNodes[i]);
                    }
                }
            }
            catch (XmlException ex)
            {
                REXLogger.Set("Engine");
                REXLogger.Log("Parse settings xml data exception!", ex);
                return false;
            }
            return Result;
        }

        /// <summary>
        /// Looks for "settings" children of the ROXML element. A failed settings node aborts, and
        /// other children go to OnParse.
        /// </summary>
        bool ProcessRootNode(XmlNode Node)
        {
            bool Result = true;
            // Рекурсивный просмотр описания с разбивкой по элементам описания - второй вариант корневого элемента
            if (Node.HasChildNodes)
            {
                for (int j = 0; j < Node.ChildNodes.Count; j++)
                {
                    // Корневой элемент
                    if (Node.ChildNodes[j].Name == "settings")
                    {
                        if (!ProcessSettingsNode(Node.ChildNodes[j]))
                            return false;

                        continue;
                    }
                    Result &= OnParse(Node.ChildNodes[j]);
                }
            }
            return Result;
        }

        /// <summary>
        /// Looks for "control" children. ProcessControlNode itself always returns true, so failure
        /// here can only come from OnParse.
        /// </summary>
        bool ProcessSettingsNode(XmlNode Node)
        {
            bool Result = true;
            // Рекурсивный просмотр описания с разбивкой по элементам описания - второй вариант корневого элемента
            if (Node.HasChildNodes)
            {
                for (int j = 0; j < Node.ChildNodes.Count; j++)
                {
                    // Корневой элемент
                    if (Node.ChildNodes[j].Name == "control")
                    {
                        if (!ProcessControlNode(Node.ChildNodes[j]))
                            return false;

                        continue;
                    }
                    Result &= OnParse(Node.ChildNodes[j]);
                }
            }
            return Result;
        }

        /// <summary>
        /// Returns false, meaning disabled, when any ';'-separated condition "op version [arch]"
        /// matches the running OS version and, if given, the process architecture. Otherwise it
        /// returns true. Example: "&gt;= 6.2 x86" on OS 10.0 in a 64-bit process matches the
        /// version, but "x64" differs from "x86", so the next condition is checked.
        /// </summary>
        public bool CheckOperatingSystem(string osDisable)
        {
            if (!string.IsNullOrEmpty(osDisable))
            {
                string[] conditions = osDisable.Split(';');
                foreach (string condition in conditions)
                {
                    if (!string.IsNullOrEmpty(condition))
                    {
                        string[] exp = condition.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        Version OSVersion = Environment.OSVersion.Version;
                        string CheckArchitecture = "";

                        string op = "=";
                        if (exp.Length > 0) op = exp[0];
                        // A condition with only one token ends the loop, leaving the remaining
                        // conditions unchecked and the result true.
                        if (exp.Length > 1)
                        {
                            OSVersion = new Version(exp[1]);
                            if (exp.Length > 2) CheckArchitecture = exp[2];

                            bool Perfomance = false;
                            if ((op == "=") && (Environment.OSVersion.Version == OSVersion)) Perfomance = true;
                            if ((op == "<") && (Environment.OSVersion.Version < OSVersion)) Perfomance = true;
                            if ((op == ">") && (Environment.OSVersion.Version > OSVersion)) Perfomance = true;
                            if ((op == "<=") && (Environment.OSVersion.Version <= OSVersion)) Perfomance = true;
                            if ((op == ">=") && (Environment.OSVersion.Version >= OSVersion)) Perfomance = true;
                            if (Perfomance)
                            {
                                if (!string.IsNullOrEmpty(CheckArchitecture))
                                {
                                    if (REXLibrary.GetProcessArchitecture() != CheckArchitecture)
                                        continue;
                                    return false;
                                }
                                return false;
                            }
                        }
                        else
                            break;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Handles only languages, userinterface and context children; other children are skipped
        /// without reaching OnParse.
        /// </summary>
        bool ProcessControlNode(XmlNode Node)
        {
            // Рекурсивный просмотр описания с разбивкой по элементам описания - ххх вариант корневого элемента
            if (Node.HasChildNodes)
            {
                for (int j = 0; j < Node.ChildNodes.Count; j++)
                {
                    // Корневой элемент
                    if (Node.ChildNodes[j].Name == "languages")
                    {
                        Languages.Supported = (bool)REXExtensionXML.GetAttributeAsBool(Node.ChildNodes[j], "supported");
                        Languages.Valid = true;
                    }
                    if (Node.ChildNodes[j].Name == "userinterface")
                    {
                        UserInterface.Supported = (bool)REXExtensionXML.GetAttributeAsBool(Node.ChildNodes[j], "supported");
                        UserInterface.Valid = true;
                    }
                    if (Node.ChildNodes[j].Name == "context")
                    {
                        REXExtensionSettingsContext c = new REXExtensionSettingsContext();
                        c.Name = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "name");
                        c.SubName = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "subname");
                        c.MinVersion = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "version");
                        c.Options = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "optionlist");
                        c.Supported = REXExtensionXML.GetAttributeAsBool(Node.ChildNodes[j], "supported");
                        c.Languages = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "languages");
                        c.Architecture = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "architecture"); 
                        c.OperatingSystem = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "os.disable"); 

                        // A missing "parameters" attribute defaults to true. ReadStatus records
                        // whether it was present.
                        if (!REXExtensionXML.IsAttribute(Node.ChildNodes[j], "parameters"))
                            c.Parameters = true;
                        else
                        {
                            c.ReadStatus.Parameters = true;
                            c.Parameters = REXExtensionXML.GetAttributeAsBool(Node.ChildNodes[j], "parameters");
                        }

                        // An architecture attribute that differs from the process's string
                        // disables the context before the OS check. The OS check runs only while
                        // the context is still supported.
                        if ((c.Architecture != "") && (REXLibrary.GetProcessArchitecture() != c.Architecture))
                            c.Supported = false;

                        if (c.Supported)
                            c.Supported = CheckOperatingSystem(c.OperatingSystem);

                        if (REXExtensionXML.IsAttribute(Node.ChildNodes[j], "form"))
                        {
                            c.ReadStatus.ControlMode = true;

                            // A "form" attribute other than "non-modal" or "control" selects child
                            // mode.
                            string ctrlmode = REXExtensionXML.GetAttributeAsString(Node.ChildNodes[j], "form");
                            c.ControlMode = REXControlMode.REXControlModeChild;
                            if (ctrlmode == "non-modal")
                                c.ControlMode = REXControlMode.REXControlModeNonModal;
                            if (ctrlmode == "control")
                                c.ControlMode = REXControlMode.REXControlModeControl;
                        }

                        ContextList.Add(c);
                        continue;
                    }
                }
            }
            return true;
        }
    }
}
