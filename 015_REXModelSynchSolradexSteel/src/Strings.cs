using System.Reflection;
using Autodesk.REX.Common;

namespace REX.ModelSynch.SolradexSteel
{
    /// <summary>
    /// Names the steel-drawing module hands to the engine.
    /// </summary>
    internal static class Strings
    {
        /// <summary>
        /// The product version name under which the engine's folders are searched for the
        /// module's assemblies, from the REX configuration; "2011" when the configuration has
        /// none.
        /// </summary>
        internal static string resourceMng
        {
            get
            {
                REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
                return string.IsNullOrEmpty(REXConfiguration.Control.VersionName) ? "2011" : REXConfiguration.Control.VersionName;
            }
        }
    }
}
