/*
 * Looks up strings across the registered resource managers in the order they were registered, and
 * the first non-empty result wins.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Resources;

namespace RexResources
{
    static class StringResources
    {
        static List<ResourceManager> m_resources = new List<ResourceManager>();

        public static void RegisterResourceManager(ResourceManager manager)
        {
            m_resources.Add(manager);
        }

        public static string FindString(string key)
        {
            string value = "";
            foreach (ResourceManager manager in m_resources)
            {
                // An exception from one manager is ignored, and the search moves on to the next.
                try
                {
                    value = manager.GetString(key);

                    if (value != "" && value != null)
                    {
                        return value;
                    }
                }
                catch (Exception)
                {
                }
            }

            // Returns the last null or empty lookup result, or an empty string when no manager is
            // registered.
            return value;
        }

    }
}
