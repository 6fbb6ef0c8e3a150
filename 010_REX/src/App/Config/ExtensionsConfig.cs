/*
 * Reads product and connection settings for the extensions from the REX configuration bound to the
 * executing assembly. Each getter calls REXConfiguration.Initialize before it reads
 * REXConfiguration.Control, so the getters can be called in any order and none depends on another.
 * A missing or empty setting falls back to a fixed default string. Is64Bit answers from the
 * running process's pointer size.
 */
using System;
using System.Reflection;
using System.Xml.Serialization;

using Autodesk.REX.Common;

namespace App.Config
{
    static class ExtensionsConfig
    {
        /// <summary>
        /// Argument {0} fills the expiry date and {1} the version text, so callers pass them in
        /// that order even though {1} appears first in the message.
        /// </summary>
        public const string BetaExpiredMessage = "The Beta version of Extensions {1} has expired on {0}";

        static DateTime? expiryDate = null;

        public static bool Is64Bit()
        {
            // Pointers are 8 bytes only in a 64-bit process, so this reports the bitness of the
            // process, not of the operating system.
            return IntPtr.Size == 8;
        }

        public static DateTime? GetExpiryDate()
        {
            return null;
        }

        public static string GetCompatibleVersion()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.CompatibileVersionName))
                return "2010";
            return REXConfiguration.Control.CompatibileVersionName;
        }

        public static string GetVersionName()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.VersionName))
                return "2011";
            return REXConfiguration.Control.VersionName;
        }


        public static string GetSolradexVersions()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Versions))
                return "18.1;19.0";
            return REXConfiguration.Control.SOLRADEX.Versions;
        }

        public static string GetSolradexPlatform()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.ACADPlatform))
                return "9030";
            return REXConfiguration.Control.SOLRADEX.ACADPlatform;
        }

        public static string GetCivil3DPlatform()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.ACADPlatform))
                return "9000" ;
            return REXConfiguration.Control.Civil3D.ACADPlatform;
        }

        public static string GetSolradexConnection()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            if (string.IsNullOrEmpty(REXConfiguration.Control.SOLRADEX.Connection))
                return "RCad2";
            return REXConfiguration.Control.SOLRADEX.Connection;
        }

        public static string GetCivil3DConnection()
        {
            REXConfiguration.Initialize(System.Reflection.Assembly.GetExecutingAssembly());
            // With no configured connection, the name is built from the version name. For example,
            // with no VersionName either, the result is "Civil3D" + "2011" = "Civil3D2011".
            if (string.IsNullOrEmpty(REXConfiguration.Control.Civil3D.Connection))
                return "Civil3D" + GetVersionName();
            return REXConfiguration.Control.Civil3D.Connection;
        }
    }
}
