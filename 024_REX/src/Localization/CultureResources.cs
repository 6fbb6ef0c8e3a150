/*
 * Keeps static localisation state for the whole process: the system culture read from the Windows
 * default LCID, the assembly that holds the resources, one shared CultureManager and a saved
 * thread culture. The GetManagerFor methods return the cached manager while the requested language
 * is unchanged and rebuild it otherwise. When the requested resources do not load, they fall back
 * to LCID 1 or en-US. SetThreadCulture must be paired with RestoreThreadCulture, and only one
 * saved pair is held.
 */
using System;
using System.Globalization;
using System.Reflection;
using Autodesk.Common.AResourcesControl;
using System.Threading;
using System.Runtime.InteropServices;
using REX.Common.Steel.Connections;

namespace Localization
{
    class CultureResources
    {
        [DllImport("kernel32.dll")]
        private static extern IntPtr GetSystemDefaultLCID();
        private static Assembly assemblyResource = null;
        static CultureManager resourceManager = null;
        /// <summary>
        /// -1 means no LCID has been requested yet, so the first GetManagerForLcid call always
        /// reloads.
        /// </summary>
        static long Language = -1;
        static string LanguageString = "";
        private static CultureInfo uiCultureInfo = null,
           cultureInfo = null;

        static System.Globalization.CultureInfo uiSent = null;
        static System.Globalization.CultureInfo cultSent = null;

        public static CultureInfo GetSystemCulture()
        {
            // Cached after the first call; if the system LCID yields no valid culture, the current
            // thread culture is used instead.
            if (cultureInfo == null)
                try
                {
                    cultureInfo = new CultureInfo((int)GetSystemDefaultLCID());
                }
                catch (Exception e)
                {
                    cultureInfo = Thread.CurrentThread.CurrentCulture;
                }
            return cultureInfo;
        }

        public static CultureInfo GetSystemUiCulture()
        {
            if (uiCultureInfo == null)
                try
                {
                    uiCultureInfo = new CultureInfo((int)GetSystemDefaultLCID());
                }
                catch (Exception e)
                {
                    uiCultureInfo = Thread.CurrentThread.CurrentUICulture;
                }
            return uiCultureInfo;
        }

        public static Assembly GetResourceAssembly()
        {
            if (assemblyResource == null)
                return Assembly.GetExecutingAssembly();
            else
                return assemblyResource;
        }

        public static void SetResourceAssembly(Assembly value)
        {
            assemblyResource = value;
        }

        public static CultureManager GetCurrentManager()
        {
            // Null until one of the GetManagerFor or Reload methods has run.
            return resourceManager;
        }

        public static CultureManager GetManagerForLcid(long lcid)
        {
            // A new LCID is stored and triggers a rebuild; the same LCID reuses the cached
            // manager, which is built here only if none exists yet.
            if (lcid != Language)
            {
                Language = lcid;
                return ReloadManagerForLcid(lcid);
            }
            if (resourceManager == null)
            {
                resourceManager = new CultureManager(GetResourceAssembly(), lcid);
                if (!resourceManager.Loaded())
                    resourceManager = new CultureManager(GetResourceAssembly(), 1);
            }
            return resourceManager;
        }

        public static CultureManager ReloadManagerForLcid(long lcid)
        {
            resourceManager = new CultureManager(GetResourceAssembly(), lcid);
            // A manager whose resources fail to load is replaced by one for LCID 1.
            if (!resourceManager.Loaded())
                resourceManager = new CultureManager(GetResourceAssembly(), 1);
            return resourceManager;
        }

        public static CultureManager GetManagerForCulture(string cultureName)
        {
            // Also reloads when the thread UI culture no longer matches the stored name, even if
            // the requested name has not changed.
            if (cultureName != LanguageString || LanguageString != Thread.CurrentThread.CurrentUICulture.Name)
            {
                LanguageString = cultureName;
                return ReloadManagerForCulture(cultureName);
            }
            if (resourceManager == null)
            {
                resourceManager = new CultureManager(GetResourceAssembly(), cultureName);
                if (!resourceManager.Loaded())
                    resourceManager = new CultureManager(GetResourceAssembly(), "en-US");
            }
            return resourceManager;
        }

        public static CultureManager ReloadManagerForCulture(string cultureName)
        {
            resourceManager = new CultureManager(GetResourceAssembly(), cultureName);
            if (!resourceManager.Loaded())
                resourceManager = new CultureManager(GetResourceAssembly(), "en-US");
            return resourceManager;
        }

        public static void SetThreadCulture(string culture)
        {
            // Only one pair is saved, so a second call before RestoreThreadCulture overwrites the
            // first originals.
            uiSent = Thread.CurrentThread.CurrentUICulture;
            cultSent = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(culture);
            Thread.CurrentThread.CurrentCulture = new CultureInfo(culture);
        }

        public static void RestoreThreadCulture()
        {
            // Restores the pair saved by the most recent SetThreadCulture.
            Thread.CurrentThread.CurrentUICulture = uiSent;
            Thread.CurrentThread.CurrentCulture = cultSent;
        }
    }
}
