/*
 * Keeps one shared, lazily loaded CultureManager for the resource assembly. It reloads that
 * manager when the requested LCID or culture name changes, and falls back to LCID 1 or en-US when
 * Loaded() reports failure. The by-LCID and by-name paths write the same cultureManager field, so
 * either getter may return a manager that the other path loaded last. SetCurrentCulture and
 * RestoreCulture swap the current thread's cultures as a pair. SystemCulture and SystemUICulture
 * query the Windows default locale once and cache the result.
 */
namespace CultureResources
{
    using Autodesk.Common.AResourcesControl;
    using System;
    using System.Globalization;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Threading;

    internal class CultureHelper
    {
        /// <summary>
        /// Null until set, in which case the getter substitutes the executing assembly; set it
        /// before the first load, because a manager that already exists is not rebuilt when this
        /// changes.
        /// </summary>
        private static Assembly resourceAssembly;
        private static CultureManager cultureManager;
        /// <summary>
        /// Starts at -1, so the first GetCultureManagerByLcid call always reloads.
        /// </summary>
        private static long lastLcid = -1L;
        private static string lastCultureName = "";
        private static CultureInfo systemUICulture = null;
        private static CultureInfo systemCulture = null;
        /// <summary>
        /// Hold the thread cultures captured by the most recent SetCurrentCulture call; a second
        /// call before RestoreCulture overwrites them, so the cultures saved first are lost.
        /// </summary>
        private static CultureInfo savedUICulture = null;
        private static CultureInfo savedCulture = null;

        [DllImport("kernel32.dll", EntryPoint = "GetSystemDefaultLCID")]
        private static extern IntPtr GetSystemDefaultLCID();

        public static Assembly ResourceAssembly
        {
            get
            {
                if (resourceAssembly == null)
                {
                    return Assembly.GetExecutingAssembly();
                }
                return resourceAssembly;
            }
            set
            {
                resourceAssembly = value;
            }
        }

        public static CultureManager GetCultureManager()
        {
            return cultureManager;
        }

        public static CultureManager GetCultureManagerByLcid(long lcid)
        {
            // A changed LCID always reloads, while an unchanged one reuses the cached manager,
            // which may have been loaded by name; for example, calls with 1033, 1033 and 1031
            // load, reuse, then load again.
            if (lcid != lastLcid)
            {
                lastLcid = lcid;
                return LoadCultureManagerByLcid(lcid);
            }
            if (ReferenceEquals(cultureManager, null))
            {
                cultureManager = new CultureManager(ResourceAssembly, lcid);
                if (!cultureManager.Loaded())
                {
                    cultureManager = new CultureManager(ResourceAssembly, (long)1L);
                }
            }
            return cultureManager;
        }

        public static CultureManager LoadCultureManagerByLcid(long lcid)
        {
            cultureManager = new CultureManager(ResourceAssembly, lcid);
            if (!cultureManager.Loaded())
            {
                cultureManager = new CultureManager(ResourceAssembly, (long)1L);
            }
            return cultureManager;
        }

        public static CultureManager GetCultureManagerByName(string name)
        {
            // Reloads when the name differs from the last one or when the last name no longer
            // matches the thread's UI culture; if the thread's UI culture stays different from
            // name, every call reloads.
            if ((name != lastCultureName) || (lastCultureName != Thread.CurrentThread.CurrentUICulture.Name))
            {
                lastCultureName = name;
                return LoadCultureManagerByName(name);
            }
            if (ReferenceEquals(cultureManager, null))
            {
                cultureManager = new CultureManager(ResourceAssembly, name);
                if (!cultureManager.Loaded())
                {
                    cultureManager = new CultureManager(ResourceAssembly, "en-US");
                }
            }
            return cultureManager;
        }

        public static CultureManager LoadCultureManagerByName(string name)
        {
            cultureManager = new CultureManager(ResourceAssembly, name);
            if (!cultureManager.Loaded())
            {
                cultureManager = new CultureManager(ResourceAssembly, "en-US");
            }
            return cultureManager;
        }

        public static void SetCurrentCulture(string name)
        {
            // Saves the cultures before switching so RestoreCulture can put both back; if new
            // CultureInfo throws for an unknown name, the saved values are updated but the
            // thread's cultures are still unchanged.
            savedUICulture = Thread.CurrentThread.CurrentUICulture;
            savedCulture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(name);
            Thread.CurrentThread.CurrentCulture = new CultureInfo(name);
        }

        public static void RestoreCulture()
        {
            // Only meaningful after SetCurrentCulture, since both values come from its last call.
            Thread.CurrentThread.CurrentUICulture = savedUICulture;
            Thread.CurrentThread.CurrentCulture = savedCulture;
        }

        public static CultureInfo SystemCulture
        {
            get
            {
                if (systemCulture == null)
                {
                    try
                    {
                        // Computed once from the Windows default LCID; if the P/Invoke or the
                        // CultureInfo construction throws, the current thread culture is cached
                        // instead and never queried again.
                        systemCulture = new CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (Exception)
                    {
                        systemCulture = Thread.CurrentThread.CurrentCulture;
                    }
                }
                return systemCulture;
            }
        }

        public static CultureInfo SystemUICulture
        {
            get
            {
                if (systemUICulture == null)
                {
                    try
                    {
                        systemUICulture = new CultureInfo((int)GetSystemDefaultLCID());
                    }
                    catch (Exception)
                    {
                        systemUICulture = Thread.CurrentThread.CurrentUICulture;
                    }
                }
                return systemUICulture;
            }
        }
    }
}
