/*
 * Reports version and platform settings for the extension. Each string getter initializes
 * REXConfiguration from the executing assembly, reads one setting, and falls back to a built-in
 * string when that setting is null or empty, so a missing configuration still yields a value.
 * Is64Bit checks the pointer size, and GetExpiryDate returns null.
 */
namespace RexVersionInfo
{
    using Autodesk.REX.Common;
    using System;
    using System.Reflection;

    internal static class ExtensionVersions
    {
        /// <summary>
        /// Composite format string: {0} takes the expiry date and {1} the second argument given to
        /// string.Format.
        /// </summary>
        public const string BetaExpiredMessage = "The Beta version of Extensions {1} has expired on {0}";
        private static DateTime? expiryDate;

        static ExtensionVersions()
        {
            expiryDate = null;
        }

        public static bool Is64Bit()
        {
            // True when pointers are 8 bytes, that is, when the process runs as 64-bit.
            return (IntPtr.Size == 8);
        }

        public static DateTime? GetExpiryDate()
        {
            // Always returns null, so callers see no expiry date.
            return null;
        }

        public static string CompatibleVersion()
        {
            // Initialize runs on every call, before the configuration is read.
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.CompatibileVersionName))
            {
                return "2010";
            }
            return REXConfiguration.Control.CompatibileVersionName;
        }

        public static string Version()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.VersionName))
            {
                return "2011";
            }
            return REXConfiguration.Control.VersionName;
        }

        public static string SupportedVersions()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Versions))
            {
                // The default holds several versions in one string, separated by a semicolon.
                return "18.1;19.0";
            }
            return REXConfiguration.Control.SOLRADEX.Versions;
        }

        public static string AcadPlatform()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.ACADPlatform))
            {
                return "9030";
            }
            return REXConfiguration.Control.SOLRADEX.ACADPlatform;
        }

        public static string Civil3DPlatform()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.ACADPlatform))
            {
                return "9000";
            }
            return REXConfiguration.Control.Civil3D.ACADPlatform;
        }

        public static string ConnectionName()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Connection))
            {
                return "RCad2";
            }
            return REXConfiguration.Control.SOLRADEX.Connection;
        }

        public static string Civil3DConnection()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.Connection))
            {
                // With no Civil3D connection set, the name is built from Version(); if VersionName
                // is empty too, the result is "Civil3D2011".
                return ("Civil3D" + Version());
            }
            return REXConfiguration.Control.Civil3D.Connection;
        }
    }
}
