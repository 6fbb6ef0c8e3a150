/*
 * Keeps one shared CultureManager, loaded from a resource assembly and chosen by a numeric
 * language id or a culture name, and falls back to language 1 or "en-US" when the requested
 * resources fail to load. The Get methods reload only when their key changes, while the Load
 * methods always reload and clear the other key, so switching between id and name lookups forces a
 * fresh load. SetCulture saves the thread's two cultures and switches both to one named culture;
 * RestoreCulture puts back the last saved pair, so calls must be paired. SystemCulture and
 * SystemUiCulture build a culture from the OS default LCID once and cache it. All state is static
 * and shared by every caller.
 */
using System;

namespace CultureResources {

    ///<summary>
    /// Culture and culture resources helper.
    ///<summary>
    internal class CultureContext {

        // Fields
        private static System.Reflection.Assembly resourceAssembly = null;
        /// <summary>
        /// Null until the first load; every Get and Load method replaces or returns this one
        /// instance.
        /// </summary>
        private static Autodesk.Common.AResourcesControl.CultureManager cultureManager;
        /// <summary>
        /// -1 marks that no id is cached, so the first id call reloads unless the id passed is -1.
        /// </summary>
        private static long lastLanguageId = -1;
        private static string lastCultureName = "";
        private static System.Globalization.CultureInfo systemUiCulture = null;
        private static System.Globalization.CultureInfo systemCulture = null;

        /// <summary>
        /// Written only by SetCulture, so RestoreCulture needs an earlier SetCulture to have
        /// something to put back.
        /// </summary>
        private static System.Globalization.CultureInfo savedUiCulture = null;
        private static System.Globalization.CultureInfo savedCulture = null;

        // Methods
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        private static extern IntPtr GetSystemDefaultLCID();

        public static System.Reflection.Assembly ResourceAssembly() {
            // With no assembly set, resources come from the assembly that contains this class.
            return (resourceAssembly == null) ? System.Reflection.Assembly.GetExecutingAssembly() : resourceAssembly;
        }

        public static void SetResourceAssembly(System.Reflection.Assembly assembly) {
            resourceAssembly = assembly;
        }

        public static Autodesk.Common.AResourcesControl.CultureManager GetCurrentCultureManager() {
            return cultureManager;
        }

        public static Autodesk.Common.AResourcesControl.CultureManager GetCultureManagerById(long langID) {

            // A new id always reloads; the same id reuses the cached manager, as a load by name
            // clears the id.
            if (langID != lastLanguageId) {
                lastLanguageId = langID;
                return LoadCultureManager(langID);
            } else {
                // Reached when the id matches but nothing is loaded yet, e.g. a first call with
                // -1, which equals the initial cached id.
                if (CultureContext.cultureManager == null) {
                    cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), langID);
                    if (!cultureManager.Loaded())
                        cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), 1L);
                }
                return cultureManager;
            }
        }

        public static Autodesk.Common.AResourcesControl.CultureManager LoadCultureManager(long langID) {
            lastCultureName = "";

            // A failed load is retried with language 1, and that result is kept even if it also
            // fails to load.
            cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), langID);
            if (!cultureManager.Loaded())
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), 1L);
            return cultureManager;
        }

        public static Autodesk.Common.AResourcesControl.CultureManager GetCultureManagerByName(string cultureName) {

            // Also reloads when the thread's UI culture has drifted from the cached name: last
            // name "fr-FR", thread UI culture "de-DE", a call with "fr-FR" loads again.
            if (cultureName != lastCultureName || lastCultureName != System.Threading.Thread.CurrentThread.CurrentUICulture.Name) {
                lastCultureName = cultureName;
                return LoadCultureManagerByName(cultureName);
            } else {
                if (CultureContext.cultureManager == null) {
                    cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), cultureName);
                    if (!cultureManager.Loaded())
                        cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), "en-US");
                }
                return cultureManager;
            }
        }

        public static Autodesk.Common.AResourcesControl.CultureManager LoadCultureManagerByName(string cultureName) {
            lastLanguageId = -1;

            cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), cultureName);
            if (!cultureManager.Loaded())
                cultureManager = new Autodesk.Common.AResourcesControl.CultureManager(ResourceAssembly(), "en-US");
            return cultureManager;
        }
        
        public static void SetCulture(string cultureName) {

            savedUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
            savedCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
            // An unknown name makes the CultureInfo constructor throw after the saved pair has
            // already been replaced.
            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(cultureName);
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(cultureName);
        }

        public static void RestoreCulture() {
            System.Threading.Thread.CurrentThread.CurrentUICulture = savedUiCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture;
        }

        public static System.Globalization.CultureInfo SystemCulture() {
            if (systemCulture == null) {
                try {
                    // The LCID is read from the OS once; the cast narrows the IntPtr returned by
                    // the import to an int.
                    systemCulture = new System.Globalization.CultureInfo((int)CultureContext.GetSystemDefaultLCID());
                }
                catch
                {
                    // Any failure caches whatever the calling thread's culture is at this first
                    // call.
                    systemCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                }

            }
            return systemCulture;
        }

        public static System.Globalization.CultureInfo SystemUiCulture() {
            if (systemUiCulture == null) {
                try {
                    // Uses the same system default LCID as SystemCulture, not a separate UI
                    // language setting.
                    systemUiCulture = new System.Globalization.CultureInfo((int)CultureContext.GetSystemDefaultLCID());
                }
                catch
                {
                    systemUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
                }
            }

            return systemUiCulture;
        }

    }
}
