using System;
using System.Collections.Generic;
using System.Text;
using System.Resources;

namespace REX.Common
{
    /// <summary>
    /// Class REXResourse provides resourse loading and resourse manegment.
    /// </summary>
    internal static class REXResources
    {
        /// <summary>
        /// Add existing ResourceManager into inner list of resourceMagers for actial REXContext.
        /// </summary>
        /// <param name="Resource">Reference to existing ResourceManager.</param>
        public static void AddResourceManager(ResourceManager Resource)
        {
            // Managers are searched in the order they were added, so the first one added wins for
            // a shared key. Duplicates are not filtered.
            Resources.Add(Resource);
        }

        /// <summary>
        /// Returns the value for the String resource with the specified name.
        /// </summary>
        /// <param name="Name">The name of a resource to look up.</param>
        /// <returns>Return resourse text for pointed string key name.</returns>
        public static string GetText(string Name)
        {
            // If no manager has a non-empty value, the result is the last manager's result: null,
            // or empty, or "" when the list is empty.
            string resaux = "";

            foreach (ResourceManager Resource in Resources)
            {
                // A manager that throws is skipped, so the search goes on to the next one.
                try
                {
                    resaux = Resource.GetString(Name);
                    if (resaux != "" && resaux != null) return resaux;
                }
                catch (Exception) { }
            }

            return resaux;
        }

        private static List<ResourceManager> Resources = new List<ResourceManager>();
    }

}
