using System.Reflection;
using System.Runtime.InteropServices;
using AResourcesControl = Autodesk.Common.AResourcesControl;

namespace Autodesk.Common
{
    /// <summary>
    /// Resources handler.
    /// </summary>
    [ComVisible(false)]
    internal class AResourcesControlManager
    {
        /// <summary>
        /// The manager is created once per process and cached; later calls return it whatever
        /// subpath or language they pass.
        /// </summary>
        private static AResourcesControl.Manager m_ResControl = null;
        private static Assembly assembly = null;

        /// <summary>
        /// Get the reseouce (o.s. language)
        /// </summary>
        public static AResourcesControl.Manager Get()
        {
            // Language 1 is the same value used as the fallback when the requested language fails
            // to load.
            return Get("res", 1);
        }

        /// <summary>
        /// Get the reseouce (by language)
        /// </summary>
        public static AResourcesControl.Manager Get(long Lang)
        {
            return Get("res", Lang);
        }

        /// <summary>
        /// Get the reseouce (by subpath & language)
        /// </summary>
        public static AResourcesControl.Manager Get(string SubPath, long Lang)
        {
            if (object.ReferenceEquals(m_ResControl, null))
            {
                // Built only on the first call, so MainAssembly must be set before any Get call to
                // take effect.
                m_ResControl = new AResourcesControl.Manager(AResourcesControlManager.MainAssembly, Lang, SubPath);
                if (!m_ResControl.Loaded())
                {
                    // If the requested language did not load, switch the same instance to language
                    // 1 and load again.
                    m_ResControl.Language = 1;
                    m_ResControl.Load();
                }
            }

            return m_ResControl;
        }

        /// <summary>
        /// Get/Set the main assembly for loading a resource file
        /// </summary>
        public static Assembly MainAssembly
        {
            get
            {
                // With no assembly set, resources come from the executing assembly.
                if (assembly == null)
                    return Assembly.GetExecutingAssembly();

                return assembly;
            }
            set
            {
                assembly = value;
            }
        }
    }
}
