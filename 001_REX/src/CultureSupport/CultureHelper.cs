/*
 * Keeps one shared localized resource manager built from a configurable assembly, and switches the
 * current thread's cultures on request. The Get methods compare the requested LCID or culture name
 * with the key of the last reload, and call the matching Load method when it has changed. Load
 * builds a manager and falls back to a fixed default when Loaded() reports false. Both paths write
 * the same static field, which GetCultureManager returns as it stands. SetCulture saves the
 * thread's cultures for RestoreCulture, and the system defaults are read once through a native
 * call and then cached.
 */
using System;

namespace CultureSupport
{
    class CultureHelper
    {
        /// <summary>
        /// While this is null, ResourceAssembly falls back to the assembly that contains this
        /// class.
        /// </summary>
        private static System.Reflection.Assembly resourceAssembly;

        /// <summary>
        /// Returns the system default locale code; the callers narrow the IntPtr to int to build a
        /// CultureInfo.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "GetSystemDefaultLCID")]

        private static extern IntPtr GetSystemDefaultLcid();
        static CultureHelper()
        {
        }

        /// <summary>
        /// Keys of the last reload, which the Get methods compare against; because lastLcid starts
        /// at -1, the first ByLcid call with any other code reloads.
        /// </summary>
        static long lastLcid = -1;
        static string lastCultureName = "";
        static System.Globalization.CultureInfo defaultUiCulture = null;
        static System.Globalization.CultureInfo defaultCulture = null;
        /// <summary>
        /// Set by SetCulture for RestoreCulture; a second SetCulture before a restore overwrites
        /// them with the custom cultures, so calls do not nest.
        /// </summary>
        static System.Globalization.CultureInfo savedUiCulture = null;
        static System.Globalization.CultureInfo savedCulture = null;

        public static System.Reflection.Assembly ResourceAssembly()
        {
            if (resourceAssembly == null)
                return System.Reflection.Assembly.GetExecutingAssembly();

            return resourceAssembly;
        }
        public static void SetResourceAssembly(System.Reflection.Assembly e)
        {
            resourceAssembly = e;
        }

        /// <summary>
        /// Возвращает локализованный набор ресурсов.
        /// </summary>
        public static Autodesk.Common.AResourcesControl.CultureManager GetCultureManager() // Get simple
        {
            return cultureManager;
        }

        /// <summary>
        /// Shared by the code path and the name path, so it holds whichever manager was built last,
        /// however it was requested.
        /// </summary>
        private static Autodesk.Common.AResourcesControl.CultureManager cultureManager;

        /// <summary>
        /// Возвращает локализованный набор ресурсов.
        /// </summary>
        public static Autodesk.Common.AResourcesControl.CultureManager GetCultureManagerByLcid(long e) // Get with LCID
        {
            // Изменился LCID - обновляем CultureManager
            if (e != lastLcid)
            {
                // For example, after a call with 1049, another call with 1049 returns the cached
                // manager, while a call with 1033 rebuilds it.
                lastLcid = e;
                return LoadCultureManagerByLcid(e);
            }

            if (object.ReferenceEquals(cultureManager, null))
            {
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), e);
                if (!cultureManager.Loaded())
                {
                    cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), 0x1); //Neutral
                }
            }
            return cultureManager;
        }

        /// <summary>
        /// Создание нового менеджера ресурсов.
        /// </summary>
        public static Autodesk.Common.AResourcesControl.CultureManager LoadCultureManagerByLcid(long e) // Create with LCID
        {
            // Replaces the shared manager without touching lastLcid, so a direct call leaves the
            // Get method's change check keyed to the earlier code.
            cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), e);
            if (!cultureManager.Loaded())
            {
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), 0x1); //Neutral
            }
            return cultureManager;
        }

        /// <summary>
        /// Возвращает локализованный набор ресурсов.
        /// </summary>
        public static Autodesk.Common.AResourcesControl.CultureManager GetCultureManagerByName(string e) // Get with Culture Name
        {
            // Изменился язык - обновляем CultureManager
            if ((e != lastCultureName) || (lastCultureName != System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
            {
                // Reloads when the name has changed or when the thread's UI culture name no longer
                // equals the last name. For example, if the last name is "ru-RU" and the thread is
                // on "de-DE", a call for "ru-RU" still reloads, and a name that never matches the
                // thread reloads on every call.
                lastCultureName = e;
                return LoadCultureManagerByName(e);
            }

            if (object.ReferenceEquals(cultureManager, null))
            {
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), e);
                if (!cultureManager.Loaded())
                {
                    cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), "en-US");
                }
            }

            return cultureManager;
        }

        /// <summary>
        /// Создание нового менеджера ресурсов.
        /// </summary>
        public static Autodesk.Common.AResourcesControl.CultureManager LoadCultureManagerByName(string e) // Create with Culture Name
        {
            cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), e);
            if (!cultureManager.Loaded())
            {
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), "en-US");
            }
            return cultureManager;
        }

        /// <summary>
        /// Изменить культуру текущего потока. 
        /// Значение сохраняется, для возврата используется метод RestoreCulture
        /// </summary>
        public static void SetCulture(string e)//Set current culture as custom neutal.
        {
            // If the name is invalid, the CultureInfo constructor throws after these saves but
            // before the thread changes.
            savedUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
            savedCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(e);
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(e);
        }

        /// <summary>
        /// Восстановить культуру текущего потока на сохранённую в классе индивидуально
        /// </summary>
        public static void RestoreCulture()  // Return back
        {
            // Needs a prior SetCulture: until then the saved fields are null, and the thread
            // culture setters reject null.
            System.Threading.Thread.CurrentThread.CurrentUICulture = savedUiCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture;
        }

        /// <summary>
        /// Культура системы по умолчанию (при ошибке - культура текущего потока)
        /// </summary>
        public static System.Globalization.CultureInfo DefaultCulture()
        {
            // The first call fixes the value. The fallback to the thread culture, taken when the
            // system code is not a valid culture identifier, is cached too and never retried.
            if (defaultCulture == null)
            {
                try
                {
                    defaultCulture = new System.Globalization.CultureInfo((int)GetSystemDefaultLcid());
                }
                catch (Exception)
                {
                    defaultCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                }
            }

            return defaultCulture;
        }

        /// <summary>
        /// Культура интерфейса по умолчанию (при ошибке - культура интерфейса текущего потока)
        /// </summary>
        public static System.Globalization.CultureInfo DefaultUiCulture()
        {
            // Uses a cache separate from DefaultCulture and the same system code, but falls back
            // to the thread's UI culture.
            if (defaultUiCulture == null)
            {
                try
                {
                    defaultUiCulture = new System.Globalization.CultureInfo((int)GetSystemDefaultLcid());
                }
                catch (Exception)
                {
                    defaultUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
                }
            }

            return defaultUiCulture;
        }
    }
}
