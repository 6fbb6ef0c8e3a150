/*
 * Collects ResourceManager instances and looks up text in them in the order they were added,
 * returning the first non-empty string.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security;
using System.Resources;

namespace REX.Shared.Common
{
    public static class REXResources
    {
        static List<ResourceManager> m_ResourcesManager;

        static REXResources()
        {
            m_ResourcesManager = new List<ResourceManager>();
        }

        public static void AddResourceManager(ResourceManager Resource)
        {
            m_ResourcesManager.Add(Resource);
        }

        public static string GetText(string Name)
        {
            string Ret = "";
            foreach (ResourceManager Res in m_ResourcesManager)
            {
                try
                {
                    // Exceptions from one manager are swallowed and the next one is tried. If none
                    // yields text, the last result is returned, which is "" for an empty list and
                    // may be null when a manager has no such entry.
                    Ret = Res.GetString(Name);
                    if (Ret != "" && Ret != null)
                    {
                        return Ret;
                    }
                }
                catch (Exception )
                {
                }
            }

            return Ret;
        }

    }
}
