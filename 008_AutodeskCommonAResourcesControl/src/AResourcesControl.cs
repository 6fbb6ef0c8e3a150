/*
 * Finds a resource assembly, reads localized strings and objects from it, and copies those strings
 * into a form's controls. Manager builds a file path from the host assembly's folder, a culture
 * subfolder and the name plus suffix plus ".dll", loads that file and wraps it in a
 * ResourceManager that GetText, GetObject and InitializeForm read from. A static table maps
 * numeric language codes to culture names in both directions. CultureManager also sets the
 * thread's culture, and ComponentResourceManagerEx lets callers swap the assembly a
 * ComponentResourceManager reads from.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Security.Cryptography;
using System.Resources;
using System.ComponentModel;
using System.Text;
using System.ComponentModel.Design.Serialization;
using System.Threading;
using System.Globalization;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.IO;

namespace Autodesk.Common.AResourcesControl
{
    /// <summary>
    /// Holds one ResourceManager, created once by Load; every read method falls back to null, "" or
    /// false while it is missing.
    /// </summary>
    public class Manager
    {
        /////////////////////////////// Data definitions ////////////////////////////////
        private static REXLanguage[] REXLanguageMap = new REXLanguage[] {
									new REXLanguage(1	, "en-US") ,
									new REXLanguage(2	, "en-CA") ,
									new REXLanguage(4	, "is-IS") ,
									new REXLanguage(5	, "sq-AL") ,
									new REXLanguage(6		, "en-US") ,
									new REXLanguage(7		, "bs-Cyrl-BA") ,
									new REXLanguage(8		, "sr-Cyrl-CS") ,
									new REXLanguage(9	, "mk-MK") ,
									new REXLanguage(20		, "ar-EG") ,
									new REXLanguage(30		, "el-GR") ,
									new REXLanguage(31		, "nl-NL") ,
									new REXLanguage(32		, "nl-BE") ,
									new REXLanguage(33		, "fr-FR") ,
									new REXLanguage(34		, "es-ES") ,
									new REXLanguage(35	, "pt-PT") , //Portugal
									new REXLanguage(36	, "hu-HU") ,
									new REXLanguage(37	, "hr-HR") ,
									new REXLanguage(38	, "sl-SI") ,
									new REXLanguage(39		, "it-IT") ,
									new REXLanguage(40	, "ro-RO") ,
									new REXLanguage(41	, "de-CH") ,
									new REXLanguage(42		, "cs-CZ") ,
									new REXLanguage(43	, "de-AT") ,
									new REXLanguage(44	, "en-GB") ,
									new REXLanguage(45		, "da-DK") ,
									new REXLanguage(46		, "sv-SE") ,
									new REXLanguage(47	, "nn-NO") ,
									new REXLanguage(48		, "pl-PL") ,
									new REXLanguage(49	, "de-DE") ,
									new REXLanguage(55, "pt-BR") ,
                    new REXLanguage(66,           "th-TH"),
									new REXLanguage(70,        "ru-RU"),
									new REXLanguage(71,     "lt-LT"),
									new REXLanguage(72,       "et-EE"),
									new REXLanguage(74,        "lv-LV"),
									new REXLanguage(75,     "be-BY"),
									new REXLanguage(79,      "uk-UA"),
									new REXLanguage(81,   "ja-JP"),
									new REXLanguage(86,    "zh-CN"),
                    new REXLanguage(90,    "tr-TR"),
                    new REXLanguage(82,     "ko-KR")
									};

        /////////////////////////////// Definitions ////////////////////////////////

        public struct REXLanguage
        {
            /// <summary>
            /// Numeric code looked up by GetCultureInfoName and returned by GetLanguage.
            /// </summary>
            public int Language;
            /// <summary>
            /// Culture name used both as a subfolder name and as a CultureInfo name.
            /// </summary>
            public string CultureInfo;

            public REXLanguage(int lang, string culture)
            {
                Language = lang;
                CultureInfo = culture;
            }
        };

        /////////////////////////////// Variables ////////////////////////////////

        private string  m_CurrentType;

        /// <summary>
        /// Name prefix a control needs to be translated when m_TransByType is false.
        /// </summary>
        private string m_TransPrefix = "TRANS_";
        /// <summary>
        /// True by default, so InitializeForm translates every control and the prefix is not
        /// checked.
        /// </summary>
        private bool   m_TransByType = true;
        /// <summary>
        /// Added to the assembly name for both the file name and the resource base name, e.g.
        /// "Tool" becomes "Tool.resources.dll".
        /// </summary>
        private string m_AssemblySuffix = ".resources";

        /// <summary>
        /// Protected so CultureManager can clear it when setting a culture fails.
        /// </summary>
        protected bool m_Loaded;

        /// <summary>
        /// -1 means no language code; Load then uses m_SubPath or m_CultureInfoName as given.
        /// </summary>
        private long   m_Lang = 1;
        private string m_CultureInfoName = "";
        private string m_AssemblyName = "";
        private string m_ResName = "Resources";
        private string m_Path = "";
        private string m_SubPath = "";

        /// <summary>
        /// Full type names, compared case-insensitively by IsTextType; AddtextType extends the
        /// list.
        /// </summary>
        private List<string> m_TextTypes = new List<string>(new string[] {
                                            "System.Windows.Forms.Label",
                                            "System.Windows.Forms.Button",
                                            "System.Windows.Forms.MenuStrip",
                                            "System.Windows.Forms.MenuItem",
                                            "System.Windows.Forms.TextBox",
                                            "System.Windows.Forms.RichTextBox" });

        private System.Resources.ResourceManager m_ResourceManager;

        /////////////////////////////// Constructors/destructors ////////////////////////////////

        public Manager() { }

        public Manager(string Path, string AssemblyName, long Lang)
        {
            Set(Path, AssemblyName, Lang);
        }

        /// <summary>
        /// m_SubPath is set before Set because Set calls Load, which reads it. Example: Location
        /// "C:\App\Tool.dll" gives path "C:\App" and name "Tool".
        /// </summary>
        public Manager(Assembly ExecutingAssembly, long Lang, string SubPath)
        {
            m_SubPath = SubPath;

            string path = ExecutingAssembly.Location;
            // The directory is everything before the last directory separator.
            int nIndex = path.LastIndexOf(System.IO.Path.DirectorySeparatorChar);
            // If Location has no separator, nIndex is -1 and Substring throws.
            path = path.Substring(0, nIndex);
            string aname = ExecutingAssembly.GetName().Name;

            Set(path, aname, Lang);
        }

        /// <summary>
        /// SubPath stays "", so Load fills it from the language table unless Lang is -1.
        /// </summary>
        public Manager(Assembly ExecutingAssembly, long Lang)
        {
            string path = ExecutingAssembly.Location;
            int nIndex = path.LastIndexOf(System.IO.Path.DirectorySeparatorChar);
            path = path.Substring(0, nIndex);
            string aname = ExecutingAssembly.GetName().Name;

            Set(path, aname, Lang);
        }

        /// <summary>
        /// Reads from the satellite assembly of the thread's UI culture; the path fields stay
        /// empty.
        /// </summary>
        public Manager(Assembly ExecutingAssembly, Thread Thread, string Name)
        {
            Load(ExecutingAssembly, Thread, Name);
        }

        /////////////////////////////// Private methods ////////////////////////////////

        //Set the data as specified in the constructor.
        private void Set(string Path, string AssemblyName, long Lang)
        {
            m_Lang = Lang;
            m_AssemblyName = AssemblyName;
            m_Path = Path;
            Load();
        }

        //Open the resource file for the current culture, or for not specific culture.
        public bool Load()
        {
            // The manager is built only once; later calls just report whether it exists, so
            // changing the properties after a successful load has no effect.
            if (m_ResourceManager == null)
            {
                string RName, AName;
                // With no language and no culture name, the resource base name is just m_ResName
                // and the file is looked up under m_SubPath as given.
                if (m_Lang == -1 && m_CultureInfoName == "")
                {
                    RName = m_ResName;
                    AName = m_Path + "\\" + m_SubPath +"\\"+ m_AssemblyName + m_AssemblySuffix + ".dll";
                }
                else
                {
                    // A language code overwrites m_SubPath with its culture name, and an unknown
                    // code yields "", which puts the file directly in m_Path. If both a code and a
                    // name are set, m_SubPath is kept.
                    if (m_CultureInfoName == "" && m_Lang != -1)
                        m_SubPath = GetCultureInfoName(m_Lang);
                    else if (m_CultureInfoName != "" && m_Lang == -1)
                        m_SubPath = m_CultureInfoName;

                    // Example: assembly "Tool" with default settings gives base name
                    // "Tool.resources.Resources".
                    RName = m_AssemblyName + m_AssemblySuffix + "." + m_ResName;
                    // Example: path "C:\App", Lang 33 gives "C:\App\fr-FR\Tool.resources.dll".
                    AName = m_Path + (m_SubPath == "" ? "\\" : "\\" + m_SubPath + "\\") + m_AssemblyName + m_AssemblySuffix + ".dll";
                }

                Assembly _assembly = null;

                try
                {
                    // Any load failure is swallowed; m_ResourceManager stays null, Load returns
                    // false, and a later call tries again.
                    _assembly = Assembly.LoadFile(AName);
                }
                catch { }

                if (!Object.Equals(_assembly, null))
                {
                    m_ResourceManager = new System.Resources.ResourceManager(RName, _assembly);
                }
            }

            m_Loaded = m_ResourceManager != null;

            return m_Loaded;

        }

        /// <summary>
        /// Uses the satellite assembly for the UI culture of the given thread, so that culture must
        /// be set before this call. On success m_Loaded is set, so Loaded() reports true.
        /// </summary>
        public void Load(Assembly ExecutingAssembly, Thread Thread, string Name)
        {
            try
            {
                // GetSatelliteAssembly throws when no satellite exists for that culture; the catch
                // below then clears m_Loaded.
                Assembly _assembly = ExecutingAssembly.GetSatelliteAssembly(Thread.CurrentUICulture);
                if (!Object.Equals(_assembly, null))
                {
                    m_ResourceManager = new System.Resources.ResourceManager(
                                            Name, _assembly);
                    m_Loaded = true;
                }
            }
            catch (System.Exception)
            {
                m_Loaded = false;
            }

        }

        public bool Loaded()
        {
            return m_Loaded;
        }

        /// <summary>
        /// Assembly.GetExecutingAssembly() here is the assembly containing Manager, not the
        /// caller's.
        /// </summary>
        public string GetCulturePath()
        {
            return GetCulturePath(Assembly.GetExecutingAssembly(), m_Lang);
        }

        public string GetCulturePath(Assembly ExecutingAssembly)
        {
            return GetCulturePath(ExecutingAssembly, m_Lang);
        }

        public string GetCulturePath(Assembly ExecutingAssembly, long Lang)
        {
            string path = ExecutingAssembly.Location;
            int nIndex = path.LastIndexOf(System.IO.Path.DirectorySeparatorChar);
            // Example: "C:\App\Tool.dll" with Lang 49 gives "C:\App\de-DE"; an unmapped code
            // leaves a trailing backslash.
            path = path.Substring(0, nIndex) + "\\" + GetCultureInfoName(Lang);

            return path;
        }

        //static methods for getting culture info
        static public string GetCultureInfoName(long Language)
        {
            // Linear scan returning the first match, so table order matters only for duplicate
            // codes.
            foreach (REXLanguage l in REXLanguageMap)
            {
                if (l.Language == Language)
                    return l.CultureInfo;
            }

            return "";
        }

        /// <summary>
        /// Exact, case-sensitive match. "en-US" appears twice in the table, so it returns 1, never
        /// 6; an unknown name returns -1, the same value Load treats as "no language".
        /// </summary>
        static public int GetLanguage(string CultureInfo)
        {
            foreach (REXLanguage l in REXLanguageMap)
            {
                if (l.CultureInfo == CultureInfo)
                    return l.Language;
            }

            return -1;
        }

        /// <summary>
        /// Null both when nothing is loaded and when the resource manager has no such entry.
        /// </summary>
        public object GetObject(string Id)
        {
            if (m_ResourceManager != null)
            {
                return m_ResourceManager.GetObject(Id);
            }

            return null;
        }

        /// <summary>
        /// Returns "" when nothing is loaded, but ResourceManager.GetString returns null for a
        /// missing key, so callers check for null.
        /// </summary>
        public string GetText(string Id)
        {
            if (m_ResourceManager != null)
            {
                return m_ResourceManager.GetString(Id);
            }
            
            return "";
        }
        //Initialize all the controls of the form with the text from the
        //resource file.
        public bool InitializeForm(Form InitForm)
        {
            // The list of text types is filled when the manager is created; it is rebuilt here
            // only if it is missing.
            if (m_TextTypes == null)
            {
                // Same six names the field initializer uses.
                m_TextTypes = new List<string>();
                m_TextTypes.Add("System.Windows.Forms.Label");
                m_TextTypes.Add("System.Windows.Forms.Button");
                m_TextTypes.Add("System.Windows.Forms.MenuStrip");
                m_TextTypes.Add("System.Windows.Forms.MenuItem");
                m_TextTypes.Add("System.Windows.Forms.TextBox");
                m_TextTypes.Add("System.Windows.Forms.RichTextBox");
            }

            // Fails before touching any control, so a form stays in its design-time text.
            if (m_ResourceManager == null)
            {
                return false;
            }

            // Only the form's direct children are visited; controls inside panels or group boxes
            // are not reached.
            foreach (Control ctrl in InitForm.Controls)
            {
                // Prefix check is ordinal and case-sensitive, e.g. "TRANS_ok" matches but
                // "trans_ok" does not.
                if (m_TransByType ||
                    ctrl.Name.StartsWith(m_TransPrefix, StringComparison.Ordinal))
                {
                    // ComboBox is checked first and has its own key scheme; it is not in the
                    // text-type list.
                    if (IsType(ctrl, "System.Windows.Forms.ComboBox"))
                    {
                        ComboBox cmbbx = (ComboBox)ctrl;
                        int nIndex;
                        for (nIndex = 0; nIndex < cmbbx.Items.Count; nIndex++)
                        {
                            // Item 0 uses key "name.Items", item 1 "name.Items1", item 2
                            // "name.Items2", and so on.
                            string strBoxText =
                                GetText(ctrl.Name + ".Items" + (nIndex == 0 ? "" : nIndex.ToString()));

                            // A missing key leaves that item's design-time text.
                            if (strBoxText != null)
                            {
                                cmbbx.Items[nIndex] = strBoxText;
                            }
                        }
                    }
                    else if (IsTextType(ctrl))
                    {
                        // Controls whose text is empty are skipped, so a blank label stays blank
                        // even if a resource exists for it.
                        if (ctrl.Text != null && ctrl.Text != "")
                        {
                            // The resource key is the control's Name.
                            string strCtrlText = GetText(ctrl.Name);
                            if (strCtrlText != null)
                            {
                                ctrl.Text = strCtrlText;
                            }
                        }
                    }
                    else
                    {
                        // Fallback for types that are neither ComboBox nor in the list; with the
                        // base hooks this branch never changes anything.
                        string str = GetUnknownText(ctrl);
                        if (str != null && str != "")
                        {
                            string strCtrlText = GetText(ctrl.Name);
                            if (strCtrlText != null)
                            {
                                // The value SetUnknownText returns is discarded.
                                SetUnknownText(ctrl, strCtrlText);
                            }
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Override to read text from control types InitializeForm does not know; returning null or
        /// "" skips the control.
        /// </summary>
        public virtual string GetUnknownText(Control Ctrl)
        {
            return null;
        }

        /// <summary>
        /// Override together with GetUnknownText to write translated text into such controls.
        /// </summary>
        public virtual string SetUnknownText(Control Ctrl, string Text)
        {
            return null;
        }

        /// <summary>
        /// Duplicates are allowed and harmless, since IsTextType only needs one match.
        /// </summary>
        public void AddtextType(string Name)
        {
            m_TextTypes.Add(Name);
        }

        private bool IsType(Control Ctrl, string Name)
        {
            // Compares the exact runtime type name, so a class derived from ComboBox does not
            // match.
            if (String.Compare(Ctrl.GetType().ToString(), Name, true) == 0)
                return true;

            return false;
        }

        private bool IsTextType(Control Ctrl)
        {
            // PredicateIsType reads m_CurrentType, so it must be assigned before Find runs.
            m_CurrentType = Ctrl.GetType().ToString();
            string str = m_TextTypes.Find(this.PredicateIsType);
            // Find returns null when no name in the list matches.
            if ((str != null) && (str != ""))
            {
                return true;
            }

            return false;
        }

        private bool PredicateIsType(String s)
        {
            if (String.Compare(s, m_CurrentType, true) == 0)
                return true;

            return false;
        }
        /////////////////////////////// Properties ////////////////////////////////
        public string CultureInfoName
        {
            // Read only by Load, and only while no resource manager exists yet.
            get { return m_CultureInfoName; }
            set { m_CultureInfoName = value; }
        }


        /// <summary>
        /// Setting this after a successful load changes GetCulturePath results but not the loaded
        /// resources.
        /// </summary>
        public long Language
        {
            get { return m_Lang; }
            set { m_Lang = value; }
        }

        public string AssemblyName
        {
            get { return m_AssemblyName; }
            set { m_AssemblyName = value; }
        }

        /// <summary>
        /// Folder Load and the constructors combine with SubPath to find the resource assembly.
        /// </summary>
        public string Path
        {
            get { return m_Path; }
            set { m_Path = value; }
        }

        public string SubPath
        {
            get { return m_SubPath; }
            set { m_SubPath = value; }
        }

        /// <summary>
        /// Only consulted when TranslateByType is false.
        /// </summary>
        public string TranslatePrefix
        {
            get { return m_TransPrefix; }
            set { m_TransPrefix = value; }
        }

        /// <summary>
        /// True translates every direct child control; false limits it to names with
        /// TranslatePrefix.
        /// </summary>
        public bool TranslateByType
        {
            get { return m_TransByType; }
            set { m_TransByType = value; }
        }

        public string AssemblySuffix
        {
            get { return m_AssemblySuffix; }
            set { m_AssemblySuffix = value; }
        }

        public string ResourcesName
        {
            get { return m_ResName; }
            set { m_ResName = value; }
        }
    }



    /// <summary>
    /// Adds thread culture setup to Manager. The base constructor loads the resource file before
    /// the constructor body sets the culture.
    /// </summary>
    public class CultureManager : Manager
    {
        /////////////////////////////// Constructors ////////////////////////////////

        public CultureManager(Assembly ExecutingAssembly, long Language)
            : base(ExecutingAssembly, -1, GetCultureInfoName(Language))
        {
            // Runs after the base constructor has already loaded "Resources" from the culture's
            // subfolder, since -1 plus a subpath selects the first branch of Load.
            SetCultureInfo(Language);
        }

        public CultureManager(Assembly ExecutingAssembly, Thread Thread, long Language)
            : base(ExecutingAssembly, -1, GetCultureInfoName(Language))
        {
            SetCultureInfo(Thread, Language);
        }

        /// <summary>
        /// SetCultureInfo runs before Load so that, when Thread is the current thread,
        /// GetSatelliteAssembly sees the requested UI culture.
        /// </summary>
        public CultureManager(Assembly ExecutingAssembly,
                              Thread Thread, long Language, String StringsStrongName)
        {
            SetCultureInfo(Thread, Language);
            Load(ExecutingAssembly, Thread, StringsStrongName);
        }

        public CultureManager(Assembly ExecutingAssembly, string CultureInfoName)
            : base(ExecutingAssembly, -1, CultureInfoName)
{
            SetCultureInfo(CultureInfoName);
        }

        public CultureManager(Assembly ExecutingAssembly, Thread Thread,
                              string CultureInfoName)
            : base(ExecutingAssembly, -1, CultureInfoName)
        {
            SetCultureInfo(Thread, CultureInfoName);
        }

        public CultureManager(Assembly ExecutingAssembly, Thread Thread,
                              string CultureInfoName, string StringsStrongName)
        {
            SetCultureInfo(Thread, CultureInfoName);
            Load(ExecutingAssembly, Thread, StringsStrongName);
        }

        /////////////////////////////// Public methods ////////////////////////////////

        public void SetCultureInfo(string Language)
        {
            // Always targets the current thread.
            SetCultureInfo(System.Threading.Thread.CurrentThread, Language);
        }

        public void SetCultureInfo(Thread Thread, string Language)
        {
            try
            {
                // Both formatting culture and UI culture are set to the same name; an invalid name
                // throws before either is changed.
                System.Threading.Thread.CurrentThread.CurrentCulture =
                    new System.Globalization.CultureInfo(Language);
                System.Threading.Thread.CurrentThread.CurrentUICulture =
                    new System.Globalization.CultureInfo(Language);
            }
            catch (System.Exception Ex)
            {
                // The error is shown to the user and m_Loaded is cleared, even if a resource
                // manager was loaded earlier.
                MessageBox.Show(Ex.Message);
                m_Loaded = false;
            }
        }

        public void SetCultureInfo(long Language)
        {
            SetCultureInfo(System.Threading.Thread.CurrentThread, Language);
        }

        public void SetCultureInfo(Thread Thread, long Language)
        {
            // An unmapped code becomes "" through GetCultureInfoName before being passed on.
            SetCultureInfo(Thread, GetCultureInfoName(Language));
        }
    }

    /// <summary>
    /// Exposes ResourceManager's protected MainAssembly so callers can point a
    /// ComponentResourceManager at another assembly.
    /// </summary>
    public class ComponentResourceManagerEx : ComponentResourceManager
    {
        public ComponentResourceManagerEx()
            : base()
        {
        }

        public ComponentResourceManagerEx(Type t)
            : base(t)
        {
        }

        public void SetMainAssembly(Assembly assembly)
        {
            // Later lookups search this assembly and its satellites instead of the one the type
            // came from.
            this.MainAssembly = assembly;
        }

        public void SetMainAssembly(string fullpath)
        {
            try
            {
                // If the file cannot be loaded the error is swallowed and MainAssembly keeps its
                // previous value.
                this.MainAssembly = Assembly.LoadFile(fullpath);
            }
            catch { }
        }
    }


}
