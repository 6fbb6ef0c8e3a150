/*
 * Hands out one shared resource manager built from a settable assembly, falling back to language 1
 * if the requested language does not load.
 */
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Diagnostics.CodeAnalysis;

using Autodesk.Common.AResourcesControl;
namespace ResourceLoading
{
    [ComVisible(false)]
    class ResourceLoader
    {
        public static Manager GetDefaultManager() { return CreateManager("res", 1); }
        public static Manager GetManager(long languageId) { return CreateManager("res", languageId); }
        /// <summary>
        /// The first call builds and caches the manager; later calls return it as is and ignore
        /// their name and language arguments.
        /// </summary>
        public static Manager CreateManager(string resourceName, long languageId)
        {
            if (ReferenceEquals(manager, null))
            { manager = new Manager(GetResourceAssembly(), languageId, resourceName); if (!manager.Loaded()) { manager.Language = 1; manager.Load(); } }
            return manager;
        }
        private static Manager manager;

        [global::System.Runtime.CompilerServices.SpecialName]
        public static Assembly GetResourceAssembly() { return resourceAssembly == null ? Assembly.GetExecutingAssembly() : resourceAssembly; }
        [global::System.Runtime.CompilerServices.SpecialName]
        public static void SetResourceAssembly(Assembly assembly) { resourceAssembly = assembly; }
        private static Assembly resourceAssembly;
    }
}
