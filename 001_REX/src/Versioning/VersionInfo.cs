/*
 * Supplies version and platform settings for the extensions. Each getter first initializes
 * REXConfiguration from the executing assembly. It then returns the configured value, or a
 * built-in default when that value is null or empty, so callers get a non-empty string even with
 * nothing configured.
 */
namespace Versioning
{
    #region Configuration
    using Autodesk.REX.Common;
    internal static class VersionInfo
    {
        /// <summary>
        /// Format string for callers: argument 0 fills the expiry date and argument 1 the name
        /// after Extensions.
        /// </summary>
        public const string BetaExpiredMessage = "The Beta version of Extensions {1} has expired on {0}";
        /// <summary>
        /// A pointer size of 8 bytes means the process is running as 64-bit.
        /// </summary>
        public static bool Is64Bit() { return System.IntPtr.Size == 8; }
        /// <summary>
        /// Always returns null, so no expiry date is ever reported.
        /// </summary>
        public static System.Nullable<System.DateTime> GetExpiryDate() { return null; }
        /// <summary>
        /// Initialization is repeated on every call, so any getter may be called first without
        /// separate setup.
        /// </summary>
        public static string GetCompatibleVersion() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.CompatibileVersionName) ? "2010" : REXConfiguration.Control.CompatibileVersionName; }
        public static string GetVersionName() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.VersionName) ? "2011" : REXConfiguration.Control.VersionName; }
        public static string GetSolradexVersions() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Versions) ? "18.1;19.0" : REXConfiguration.Control.SOLRADEX.Versions; }
        public static string GetSolradexPlatform() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.ACADPlatform) ? "9030" : REXConfiguration.Control.SOLRADEX.ACADPlatform; }
        public static string GetCivil3DPlatform() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.Civil3D.ACADPlatform) ? "9000" : REXConfiguration.Control.Civil3D.ACADPlatform; }
        public static string GetSolradexConnection() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Connection) ? "RCad2" : REXConfiguration.Control.SOLRADEX.Connection; }
        /// <summary>
        /// The default is built from the version name, so with nothing configured at all it yields
        /// Civil3D2011.
        /// </summary>
        public static string GetCivil3DConnection() { REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly()); return System.String.IsNullOrEmpty(REXConfiguration.Control.Civil3D.Connection) ? "Civil3D" + GetVersionName() : REXConfiguration.Control.Civil3D.Connection; }
    }
    #endregion
}
