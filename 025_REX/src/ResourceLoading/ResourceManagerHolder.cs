/*
 * Holds one lazily built resources Manager, named "res", drawn from a settable assembly that
 * defaults to the executing assembly. The first call fixes the manager for the rest of the
 * process.
 */
namespace ResourceLoading
{
    ///<summary>
    /// Holds the shared resources manager.
    ///<summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    internal class ResourceManagerHolder
    {
        // Fields
        private static Autodesk.Common.AResourcesControl.Manager manager;
        private static System.Reflection.Assembly resourceAssembly;

        // Methods
        public static Autodesk.Common.AResourcesControl.Manager GetManager()
        {
            return LoadManager("res", 1L);
        }

        public static Autodesk.Common.AResourcesControl.Manager GetManagerByLanguage(long language)
        {
            return LoadManager("res", language);
        }

        public static Autodesk.Common.AResourcesControl.Manager LoadManager(string name, long language)
        {
            // Later calls return the cached manager whatever name or language they pass, so
            // GetManagerByLanguage after GetManager still gives the language-1 manager.
            if (object.ReferenceEquals(manager, null))
            {
                manager = new Autodesk.Common.AResourcesControl.Manager(GetResourceAssembly(), language, name);
                if (!manager.Loaded())
                {
                    // A failed load is retried in language 1 on the same instance.
                    manager.Language = 1L;
                    manager.Load();
                }
            }
            return manager;
        }

        public static System.Reflection.Assembly GetResourceAssembly()
        {
            return (resourceAssembly == null) ? System.Reflection.Assembly.GetExecutingAssembly() : resourceAssembly;
        }

        public static void SetResourceAssembly(System.Reflection.Assembly assembly)
        {
            resourceAssembly = assembly;
        }
    }
}
