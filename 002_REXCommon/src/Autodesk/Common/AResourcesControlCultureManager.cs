/*
 * Keeps one shared resource culture manager in static state and rebuilds it when the requested key
 * changes. The key is either a numeric language or a culture name, and a manager that fails to
 * load is replaced with one for language 1 or "en-US". A rebuild by one kind of key clears the
 * remembered value of the other kind, so the next request by the other kind always rebuilds. The
 * class also saves and restores the current thread's cultures around a temporary switch. It
 * caches, on first read, the culture given by the system default LCID.
 */
using System;


using System.Reflection;

namespace Autodesk.Common
{
    class AResourcesControlCultureManager
    {
        /// <summary>
        /// The one cached manager shared by both the numeric and the culture-name paths; it holds
        /// whichever was built last.
        /// </summary>
        static private Autodesk.Common.AResourcesControl.CultureManager m_ResControl;
        static private System.Reflection.Assembly assembly;

        /// <summary>
        /// -1 means no numeric language is remembered; ReGet(string) resets it to this value.
        /// </summary>
        static private long m_Language = -1;
        /// <summary>
        /// Empty means no culture name is remembered; ReGet(long) resets it to this value.
        /// </summary>
        static private string m_CultureInfo = "";

        /// <summary>
        /// Falls back to the assembly that contains this class while nothing has been assigned. Set
        /// it before the first Get so managers are built against the intended assembly; managers
        /// already cached are not rebuilt when it changes.
        /// </summary>
        public static Assembly MainAssembly
        {
            get
            {
                if (assembly == null)
                {
                    return Assembly.GetExecutingAssembly();
                }
                else
                {
                    return assembly;
                }
            }
            set
            {
                assembly = value;
            }
        }

        /// <summary>
        /// Returns the cached manager without building one, so it is null until some keyed Get or
        /// ReGet has run.
        /// </summary>
        public static AResourcesControl.CultureManager Get()
        {
            return m_ResControl;
        }

        public static AResourcesControl.CultureManager Get(long Lang)
        {
            // A new language is remembered before rebuilding. For example, Get(5) followed by
            // Get(5) rebuilds only once. Get(5) called after Get("de-DE") rebuilds, because the
            // culture path set the remembered language to -1.
            if (Lang != m_Language)
            {
                m_Language = Lang;
                return ReGet(Lang);
            }
            // Reached only when Lang equals the remembered language; a culture-based rebuild clears
            // the remembered language, so the cached manager here was built for Lang.
            if (object.ReferenceEquals(m_ResControl, null))
            {
                // Reached with no manager, for example on a first call of Get(-1), because -1
                // already matches the initial remembered value.
                m_ResControl = new AResourcesControl.CultureManager(MainAssembly, Lang);
                if (m_ResControl.Loaded() == false)
                {
                    // Falls back to language 1 when the requested language's resources did not
                    // load.
                    m_ResControl = new AResourcesControl.CultureManager(MainAssembly, 1);
                }
            }
            return m_ResControl;
        }

        /// <summary>
        /// Always builds a new manager. It clears the remembered culture name but leaves the
        /// remembered language as it is; Get(long) sets that before calling here.
        /// </summary>
        public static AResourcesControl.CultureManager ReGet(long Lang)
        {
            m_CultureInfo = "";
            m_ResControl = new AResourcesControl.CultureManager(MainAssembly, Lang);
            if (m_ResControl.Loaded() == false)
            {
                m_ResControl = new AResourcesControl.CultureManager(MainAssembly, 1);
            }
            return m_ResControl;
        }

        public static AResourcesControl.CultureManager Get(string CultureInfoName)
        {
            // Rebuilds when the name differs from the remembered one, or when the remembered name
            // no longer matches the thread's UI culture. For example, with "fr-FR" remembered and
            // a thread UI culture of "en-US", every Get("fr-FR") builds a new manager.
            if ((CultureInfoName != m_CultureInfo) || (m_CultureInfo != System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
            {
                m_CultureInfo = CultureInfoName;
                return ReGet(CultureInfoName);
            }
            if (object.ReferenceEquals(m_ResControl, null))
            {
                m_ResControl = new AResourcesControl.CultureManager(MainAssembly, CultureInfoName);
                if (m_ResControl.Loaded() == false)
                {
                    // Falls back to "en-US" when the named culture's resources did not load.
                    m_ResControl = new AResourcesControl.CultureManager(MainAssembly, "en-US");
                }
            }
            return m_ResControl;
        }

        public static AResourcesControl.CultureManager ReGet(string CultureInfoName)
        {
            // Clearing the remembered language makes a following Get(long) with any language other
            // than -1 rebuild instead of returning this culture-based manager.
            m_Language = -1;
            m_ResControl = new AResourcesControl.CultureManager(MainAssembly, CultureInfoName);
            if (m_ResControl.Loaded() == false)
            {
                m_ResControl = new AResourcesControl.CultureManager(MainAssembly, "en-US");
            }
            return m_ResControl;
        }


        /// <summary>
        /// Saves both current thread cultures into the Temp fields, then switches both to
        /// CultureName. CultureInfo throws for a name it does not know. A second call before the
        /// restore overwrites the saved pair, so calls must be paired with
        /// CurrentThreadCultureRestore.
        /// </summary>
        public static void CurrentThreadCultureSet(string CultureName)
        {
            TempUICultureRef = System.Threading.Thread.CurrentThread.CurrentUICulture;
            TempCultureRef = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(CultureName);
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(CultureName);

        }

        /// <summary>
        /// Puts back the pair saved by the last CurrentThreadCultureSet. Before any such call the
        /// saved fields are still null.
        /// </summary>
        public static void CurrentThreadCultureRestore()
        {
            System.Threading.Thread.CurrentThread.CurrentUICulture = TempUICultureRef;
            System.Threading.Thread.CurrentThread.CurrentCulture = TempCultureRef;
        }

        /// <summary>
        /// Caches filled once by the User* properties and never refreshed.
        /// </summary>
        static System.Globalization.CultureInfo CurrentUICultureRef = null;
        static System.Globalization.CultureInfo CurrentCultureRef = null;

        /// <summary>
        /// Hold the thread cultures that were in effect before the last CurrentThreadCultureSet.
        /// </summary>
        static System.Globalization.CultureInfo TempUICultureRef = null;
        static System.Globalization.CultureInfo TempCultureRef = null;


        /// <summary>
        /// On first read, builds the culture from the system default LCID. If that throws, it takes
        /// the thread's culture at that moment. The value is then fixed for the rest of the
        /// process.
        /// </summary>
        public static System.Globalization.CultureInfo UserCurrentCulture
        {
            get
            {
                if (CurrentCultureRef == null)
                {
                    try
                    {
                        CurrentCultureRef = new System.Globalization.CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (System.Exception)
                    {
                        CurrentCultureRef = System.Threading.Thread.CurrentThread.CurrentCulture;
                    }
                }

                return CurrentCultureRef;
            }
        }

        /// <summary>
        /// Same as UserCurrentCulture, but the fallback is the thread's UI culture and the result
        /// goes into the separate UI cache.
        /// </summary>
        public static System.Globalization.CultureInfo UserCurrentUICulture
        {
            get
            {
                if (CurrentUICultureRef == null)
                {
                    try
                    {
                        CurrentUICultureRef = new System.Globalization.CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (System.Exception)
                    {
                        CurrentUICultureRef = System.Threading.Thread.CurrentThread.CurrentUICulture;
                    }
                }

                return CurrentUICultureRef;
            }
        }

        /// <summary>
        /// Native call returning the system default locale id. The return is declared as IntPtr and
        /// cast to int by the callers above.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
        private static extern IntPtr GetSystemDefaultLCID();

    }
}
