/*
 * Keeps one shared resource manager, loaded from MainAssembly, keyed by either a numeric language
 * or a culture name. The Get overloads reuse it while the key matches and otherwise rebuild it
 * through ReGet. ReGet falls back to language 1 or "en-US" when loading fails. Each ReGet clears
 * the other kind of key, so the next lookup by that kind reloads. The class also saves and
 * restores the current thread's cultures and lazily caches the system default culture.
 */
using System;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Reflection;

using AResourcesControl = Autodesk.Common.AResourcesControl;

namespace Autodesk.Common
{
    /// <summary>
    /// Resources handler.
    /// </summary>
    internal class AResourcesControlCultureManager
    {
        /// <summary>
        /// Language of the cached manager; -1 means the manager was last loaded by culture name or
        /// not loaded yet.
        /// </summary>
        static long m_Language = -1;
        /// <summary>
        /// Culture name of the cached manager; ReGet(long) clears it so that the next name lookup
        /// reloads.
        /// </summary>
        static string m_CultureInfo = "";
        static CultureInfo CurrentUICultureRef = null;
        static CultureInfo CurrentCultureRef = null;
        /// <summary>
        /// Thread cultures saved by CurrentThreadCultureSet for CurrentThreadCultureRestore to put
        /// back; a second Set before Restore overwrites them.
        /// </summary>
        static CultureInfo TempUICultureRef = null;
        static CultureInfo TempCultureRef = null;

        /// <summary>
        /// Returns the system default locale identifier, which the user culture properties turn
        /// into a CultureInfo.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr GetSystemDefaultLCID();

        /// <summary>
        /// Get/Set the main assembly for loading a resource file
        /// </summary>
        public static Assembly MainAssembly
        {
            get
            {
                // Falls back to the executing assembly while no assembly has been set; a new value
                // affects only managers created later.
                if (assembly == null)
                    return Assembly.GetExecutingAssembly();

                return assembly;
            }
            set
            {
                assembly = value;
            }
        }

        private static Assembly assembly = null;
        /// <summary>
        /// Single manager shared by every Get and ReGet overload; each reload replaces it.
        /// </summary>
        private static AResourcesControl.CultureManager m_ResControl = null;

        /// <summary>
        /// Get the reseouce (o.s. language)
        /// </summary>
        public static AResourcesControl.CultureManager Get()
        {
            return m_ResControl;
        }

        /// <summary>
        /// Get the reseouce (by language)
        /// </summary>
        public static AResourcesControl.CultureManager Get(long Lang)
        {
            // A changed language always reloads, e.g. Get(1033) after Get(1036) builds a new
            // manager instead of returning the cached one.
            if (Lang != m_Language)
            {
                m_Language = Lang;
                return ReGet(Lang);
            }

            // Guards the case where the requested language already matches but no manager exists
            // yet.
            if (object.ReferenceEquals(m_ResControl, null))
            {
                m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, Lang);
                // Language 1 is the fallback when the requested language's resources cannot be
                // loaded.
                if (!m_ResControl.Loaded())
                    m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, 1);
            }

            return m_ResControl;
        }

        /// <summary>
        /// Get the reseouce (by language)
        /// </summary>
        public static AResourcesControl.CultureManager ReGet(long Lang)
        {
            // Clearing the name key makes a later Get(string) reload instead of returning this
            // language-based manager.
            m_CultureInfo = "";
            m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, Lang);
            if (!m_ResControl.Loaded())
                m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, 1);

            return m_ResControl;
        }

        /// <summary>
        /// Get the reseouce (by language)
        /// </summary>
        public static AResourcesControl.CultureManager Get(string CultureInfoName)
        {
            // Also reloads when the thread's UI culture has moved away from the cached name, even
            // if the same name is requested again.
            if (CultureInfoName != m_CultureInfo || m_CultureInfo != System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
            {
                m_CultureInfo = CultureInfoName;
                return ReGet(CultureInfoName);
            }

            if (object.ReferenceEquals(m_ResControl, null))
            {
                m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, CultureInfoName);
                if (!m_ResControl.Loaded())
                    m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, "en-US");
            }

            return m_ResControl;
        }

        /// <summary>
        /// Get the reseouce (by language)
        /// </summary>
        public static AResourcesControl.CultureManager ReGet(string CultureInfoName)
        {
            // Resetting to -1 makes a later Get(long) reload instead of returning this name-based
            // manager.
            m_Language = -1;
            m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, CultureInfoName);
            if (!m_ResControl.Loaded())
                m_ResControl = new AResourcesControl.CultureManager(AResourcesControlCultureManager.MainAssembly, "en-US");

            return m_ResControl;
        }

        /// <summary>
        /// Cuurent thread Culture Set.
        /// </summary>
        /// <param name="CultureName">Culture name</param>
        public static void CurrentThreadCultureSet(string CultureName)
        {
            // Saves both thread cultures first so that CurrentThreadCultureRestore can undo the
            // change; Restore only has values after this runs.
            TempUICultureRef = System.Threading.Thread.CurrentThread.CurrentUICulture;
            TempCultureRef = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(CultureName);
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(CultureName);
        }

        /// <summary>
        /// Cuurent thread Culture Restore.
        /// </summary>
        public static void CurrentThreadCultureRestore()
        {
            // Puts back the cultures saved by the most recent CurrentThreadCultureSet.
            System.Threading.Thread.CurrentThread.CurrentUICulture = TempUICultureRef;
            System.Threading.Thread.CurrentThread.CurrentCulture = TempCultureRef;
        }

        /// <summary>
        /// Get User Currnet Culture.
        /// </summary>
        public static CultureInfo UserCurrentCulture
        {
            get
            {
                // Computed once; later changes to the thread culture do not change the cached
                // value.
                if (CurrentCultureRef == null)
                {
                    try
                    {
                        CurrentCultureRef = new System.Globalization.CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (Exception)
                    {
                        // Used when the system locale identifier cannot be turned into a
                        // CultureInfo.
                        CurrentCultureRef = System.Threading.Thread.CurrentThread.CurrentCulture;
                    }
                }
                return CurrentCultureRef;
            }
        }
        /// <summary>
        /// Get User Currnet UICulture.
        /// </summary>
        public static CultureInfo UserCurrentUICulture
        {
            get
            {
                // Cached separately from UserCurrentCulture but built the same way, from the
                // system default locale.
                if ((CurrentUICultureRef == null))
                {
                    try
                    {

                        CurrentUICultureRef = new System.Globalization.CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (Exception)
                    {
                        CurrentUICultureRef = System.Threading.Thread.CurrentThread.CurrentUICulture;
                    }
                }
                return CurrentUICultureRef;
            }
        }
    }
}
