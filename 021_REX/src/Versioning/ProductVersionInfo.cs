/*
 * Supplies version, platform and connection strings for the executing assembly, read from
 * REXConfiguration.Control, with a fixed default returned whenever a setting is null or empty.
 * Every getter calls REXConfiguration.Initialize with the executing assembly before reading, so
 * callers need no separate setup step and can call the getters in any order. It also reports
 * whether the current process is 64-bit.
 */
using System;
using System.Reflection;

using System.Windows.Forms;

using Autodesk.REX.Common;

namespace Versioning
{
    internal static class ProductVersionInfo
    {
        /// <summary>
        /// Placeholder {0} takes the expiry date and {1} the version, so format arguments must be
        /// passed date first even though the version appears first in the text.
        /// </summary>
        public const string BetaExpiredMessage = "The Beta version of Extensions {1} has expired on {0}";

        private static DateTime? expirationDate;

        static ProductVersionInfo()
        {
            ProductVersionInfo.expirationDate = null;
        }

        public static bool Is64BitProcess()
        {
            // Pointer size is 8 bytes only in a 64-bit process, so a 32-bit process on a 64-bit OS
            // returns false.
            return System.IntPtr.Size == 8;
        }

        public static DateTime? GetExpirationDate()
        {
            return null;
        }

        public static string GetCompatibleVersionName()
        {
            
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.CompatibileVersionName)) return "2010";
            
            return REXConfiguration.Control.CompatibileVersionName;
            
        }

        public static string GetVersionName()
        {
            

            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.VersionName)) return "2011";
            

            return REXConfiguration.Control.VersionName;

            
        }

        public static string GetSolradexVersions()
        {
            
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            // The fallback holds two entries separated by a semicolon within a single string.
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Versions)) return "18.1;19.0";

            return REXConfiguration.Control.SOLRADEX.Versions;
        }

        public static string GetSolradexPlatform()
        {
           
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.ACADPlatform)) return "9030";

            return REXConfiguration.Control.SOLRADEX.ACADPlatform;
        }

        public static string GetCivil3DPlatform()
        {
            
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.ACADPlatform)) return "9000";

            return REXConfiguration.Control.Civil3D.ACADPlatform;
        }

        public static string GetSolradexConnection()
        {
            

            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Connection)) return "RCad2";

            return REXConfiguration.Control.SOLRADEX.Connection;
        }

        public static string GetCivil3DConnection()
        {
            REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
            // The default is built from GetVersionName, so if VersionName is also unset this
            // yields "Civil3D2011"; that call runs Initialize a second time.
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.Connection)) return "Civil3D" + GetVersionName();

            return REXConfiguration.Control.Civil3D.Connection;
        }
    }
}
