/*
 * Lazily creates one shared resource manager for the main assembly and returns it on every later
 * call. If the requested language does not load, the same manager is switched to language 1 and
 * loaded again.
 */
using System.Reflection;

namespace Autodesk.Common
{
    [System.Runtime.InteropServices.ComVisible(false)]
    class AResourcesControlManager
    {
        static private Autodesk.Common.AResourcesControl.Manager m_ResControl;
        static private System.Reflection.Assembly assembly;

        /// <summary>
        /// Uses the "res" sub-path and language 1; the arguments only matter if this is the first
        /// call.
        /// </summary>
        public static AResourcesControl.Manager Get()
        {
            return Get("res", 1);
        }

        public static AResourcesControl.Manager Get(long Lang)
        {
            return Get("res", Lang);
        }
        /// <summary>
        /// SubPath and Lang are used only when no manager exists yet; later calls return the cached
        /// one whatever they pass.
        /// </summary>
        public static AResourcesControl.Manager Get(string SubPath, long Lang)
        {
            if (object.ReferenceEquals(m_ResControl, null))
            {
                m_ResControl = new AResourcesControl.Manager(MainAssembly, Lang, SubPath);

                if (m_ResControl.Loaded() == false)
                {
                    // Reuses the same object and reloads it for language 1 instead of constructing
                    // a second manager.
                    m_ResControl.Language = 1;
                    m_ResControl.Load();
                }
            }
            return m_ResControl;
        }

        /// <summary>
        /// Returns the assembly that contains this class until one is assigned; it must be set
        /// before the first Get to take effect.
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
    }
}
