/*
 * Keeps one shared CultureManager that loads localized resources from a chosen assembly and
 * rebuilds it only when the requested language changes. It also switches the current thread's
 * culture on request. Callers ask for the manager either by a numeric LCID or by a culture name.
 * Each path remembers its own last key, and the builder of the other path clears that key, so
 * alternating between the two paths rebuilds the manager each time. SetCulture and RestoreCulture
 * form a pair around culture-specific work, and the OS culture is read once from the Windows
 * default LCID and then cached.
 */
using System;
using System.Globalization;
using System.Threading;
using System.Reflection;

using Autodesk.Common.AResourcesControl;
using System.Runtime.InteropServices;

namespace Localization
{
    /// <summary>
    /// Culture information (Resource Control)
    /// </summary>
    class CultureHelper
    {
        #region Local Variables
        /// <summary>
        /// Null means resources come from the executing assembly, as GetResourceAssembly resolves
        /// on each call.
        /// </summary>
        private static Assembly resourceAssembly = null;
        /// <summary>
        /// The single manager handed out by every getter; each Create method replaces it, so an
        /// earlier reference a caller still holds is not updated.
        /// </summary>
        private static CultureManager cultureManager = null;
        /// <summary>
        /// Last LCID requested through the LCID path; -1 means the current manager was not built
        /// from an LCID, so the next LCID request always rebuilds.
        /// </summary>
        private static long currentLcid = -1;
        /// <summary>
        /// Last name requested through the name path; empty means the current manager was not built
        /// from a name.
        /// </summary>
        private static string currentLanguage = "";
        private static CultureInfo systemUiCulture = null;
        private static CultureInfo systemCulture = null;
        /// <summary>
        /// Thread cultures captured by SetCulture for RestoreCulture; only one level is kept, so a
        /// second SetCulture before a restore overwrites the first saved pair.
        /// </summary>
        private static CultureInfo savedUiCulture = null;
        private static CultureInfo savedCulture = null;
        #endregion

        #region Local Properties
        /// <summary>
        /// Plugin assembly informations
        /// </summary>
        public static Assembly GetResourceAssembly()
        {
            if (resourceAssembly == null)
            {
                return Assembly.GetExecutingAssembly();
            }
            else
            {
                return resourceAssembly;
            }
        }
        public static void SetResourceAssembly( Assembly assembly )
        {
            resourceAssembly = assembly;
        }
        #endregion

        #region Multilingual languages
        /// <summary>
        /// The culture information acquisition method 
        /// that OBJECTS
        /// </summary>
        public static CultureManager GetCultureManager()
        {
            return cultureManager;
        }
        /// <summary>
        /// The culture information acquisition method 
        /// that ARX
        /// </summary>
        public static CultureManager GetCultureManagerByLcid(long nArxLanguage)
        {
            // A new LCID always rebuilds and a repeated one reuses the cached manager. Example:
            // two calls with 1036 build once, then a call with 1033 builds again.
            if (nArxLanguage != currentLcid)
            {
                currentLcid = nArxLanguage;
                return CreateCultureManagerByLcid(nArxLanguage);
            }

            // Reached only for a repeated LCID: builds lazily if no manager exists yet, falling
            // back to LCID 1 when the requested resources do not load.
            if (ReferenceEquals(cultureManager, null))
            {
                cultureManager = new CultureManager(GetResourceAssembly(), nArxLanguage);
                // Use the default language when no resources
                if (!cultureManager.Loaded())
                {
                    cultureManager = new CultureManager(GetResourceAssembly(), 1);
                }
            }
            return cultureManager;
        }
        public static CultureManager CreateCultureManagerByLcid(long nArxLanguage)
        {
            // Clears the name key so the next GetCultureManagerByName call rebuilds instead of
            // returning this LCID-based manager.
            currentLanguage = "";
            cultureManager = new CultureManager(GetResourceAssembly(), nArxLanguage);
            // Use the default language when no resources
            if (!cultureManager.Loaded())
            {
                cultureManager = new CultureManager(GetResourceAssembly(), 1);
            }
            return cultureManager;
        }
        /// <summary>
        /// The culture information acquisition method 
        /// that .NET Browser
        /// </summary>
        public static CultureManager GetCultureManagerByName(string aLanguage)
        {
            // Rebuilds when the name differs from the last one, or when the thread's UI culture
            // name no longer matches it, e.g. "fr-FR" was cached but the thread now runs "de-DE".
            if (aLanguage != currentLanguage ||
                currentLanguage != Thread.CurrentThread.CurrentUICulture.Name)
            {
                currentLanguage = aLanguage;
                return CreateCultureManagerByName(aLanguage);
            }

            if (ReferenceEquals(cultureManager, null))
            {
                cultureManager = new CultureManager(GetResourceAssembly(), aLanguage);
                // Use "en-US" when no resources
                if (!cultureManager.Loaded())
                {
                    cultureManager = new CultureManager(GetResourceAssembly(), "en-US");
                }
            }
            return cultureManager;
        }
        public static CultureManager CreateCultureManagerByName(string aLanguage)
        {
            // Resets the LCID key to -1 so the next LCID request rebuilds.
            currentLcid = -1;
            cultureManager = new CultureManager(GetResourceAssembly(), aLanguage);
            // Use "en-US" when no resources
            if (!cultureManager.Loaded())
            {
                // Falls back to the "en-US" resources when the requested culture has none loaded.
                cultureManager = new CultureManager(GetResourceAssembly(), "en-US");
            }
            return cultureManager;
        }
        /// <summary>
        /// Set culture information
        /// </summary>
        public static void SetCulture(string strLCID)
        {
            // Changing the culture of a thread
            // (Especially target to a clearance notation.)
            savedUiCulture = Thread.CurrentThread.CurrentUICulture;
            savedCulture = Thread.CurrentThread.CurrentCulture;
            // Both the UI culture and the formatting culture switch, so resource lookup and number
            // and date formatting follow strLCID, which the CultureInfo constructor reads as a
            // culture name.
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(strLCID);
            Thread.CurrentThread.CurrentCulture = new CultureInfo(strLCID);
        }
        /// <summary>
        /// Undo set culture information
        /// </summary>
        public static void RestoreCulture()
        {
            // Puts back the pair captured by the last SetCulture, so it belongs after a SetCulture
            // call.
            Thread.CurrentThread.CurrentUICulture = savedUiCulture;
            Thread.CurrentThread.CurrentCulture = savedCulture;
        }
        #endregion

        #region Local APIes
        [DllImport("kernel32.dll")]
        private static extern IntPtr GetSystemDefaultLCID();
        #endregion

        #region Local Properties (OS language information)
        /// <summary>
        /// OS language acquisition
        /// </summary>
        public static CultureInfo GetSystemCulture()
        {
            // Computed once and cached; if the OS LCID cannot form a CultureInfo, the thread's
            // current culture is cached instead.
            if (systemCulture == null)
            {
                try
                {
                    // The LCID comes back as IntPtr and is narrowed to int for the
                    // CultureInfo(int) constructor.
                    systemCulture = new CultureInfo((int)GetSystemDefaultLCID());
                }
                catch (Exception)
                {
                    systemCulture = Thread.CurrentThread.CurrentCulture;
                }
            }
            return systemCulture;
        }
        /// <summary>
        /// Display UI in OS language
        /// </summary>
        public static CultureInfo GetSystemUiCulture()
        {
            // Uses the same OS LCID as GetSystemCulture but is cached separately and falls back to
            // the thread's UI culture instead.
            if (systemUiCulture == null)
            {
                try
                {
                    systemUiCulture = new CultureInfo((int)GetSystemDefaultLCID());
                }
                catch (Exception)
                {
                    systemUiCulture = Thread.CurrentThread.CurrentUICulture;
                }
            }
            return systemUiCulture;
        }
        #endregion
    }
}
