/*
 * Looks up install folders of desktop products in the Windows registry and returns them as
 * strings, or null when nothing matches. GetCurrentSOLRADEXPath scans the subkeys of one
 * machine-wide key for a version name and reads a PATHBIN value. GetCurrentAcadPath first turns a
 * version request into a key name. It then picks a subkey name from the current user's hive and
 * reads AcadLocation for that subkey from the local machine hive. A semicolon-separated list is
 * tried entry by entry through recursion.
 */
using System;
using Microsoft.Win32;

namespace REX.Common
{
    internal static class REXCooperation
    {
        /// <summary>
        /// Method finds registry record with PATHBIN of SOLRADEX
        /// </summary>
        /// <param name="VersionName">SOLRADEX version search name</param>
        /// <returns>Path to SOLRADEX bin folder if found else null</returns>
        public static string GetCurrentSOLRADEXPath(string VersionName)
        {
            RegistryKey RootKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\Structural\SOLRADEX\RBCT");
            if (RootKey != null)
            {
                // Only the first subkey whose name contains VersionName is used; an empty
                // VersionName matches the first subkey.
                string[] sk = RootKey.GetSubKeyNames();
                if (sk != null)
                {
                    foreach (string key in sk)
                    {
                        if (key.IndexOf(VersionName) >= 0)
                        {
                            RegistryKey Dir = RootKey.OpenSubKey(key + @"\Directories");
                            // A matching subkey without a Directories child ends the search with
                            // null, and later matching subkeys are not tried.
                            if (Dir == null)
                                break;
                            // A missing PATHBIN value yields null; a value that is not a string
                            // fails the cast, is caught, and also gives null.
                            try { return (string)Dir.GetValue("PATHBIN"); }
                            catch { break; }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Method returns actualy installed ACAD according the shoosed version name
        /// </summary>
        /// <param name="Version">ACAD version search name</param>
        /// <param name="ProductVersion">ACAD product version search name</param>
        /// <returns>Path to the ACAD location if found else null</returns>
        public static string GetCurrentAcadPath(string Version,
                                                string ProductVersion)
        {
            // A list such as "18.0;17.2" is tried left to right and the first non-null path wins.
            // The split pieces contain no semicolon, so each recursive call takes the
            // single-version path below.
            if (Version != null && Version.IndexOf(';') != -1)
            {
                string[] vers = Version.Split(';');
                if (vers != null && (vers.Length > 0))
                {
                    foreach (string version in vers)
                    {
                        string acadlocation = GetCurrentAcadPath(version, ProductVersion);
                        if (acadlocation != null)
                            return acadlocation;
                    }
                }
                return null;
            }

            // Despite its name, this is the current user's hive. Only the CurVer lookup reads it;
            // the final location comes from the local machine hive.
            RegistryKey LocalMach = Microsoft.Win32.Registry.CurrentUser;
            if (LocalMach != null && Version != null)
            {
                // An entry with a colon carries its own product filter: "17.2:ABC" sets Version to
                // "17.2" and ProductVersion to "ABC", overriding the argument.
                if (Version.IndexOf(':') != -1)
                {
                    string[] ver_ = Version.Split(':');
                    if (ver_ != null && ver_.Length >= 2)
                    {
                        Version = ver_[0];
                        ProductVersion = ver_[1];
                    }
                }

                // Version is turned into a key name, so "17" becomes "R17.0" and "17.2" becomes
                // "R17.2".
                if (Version.IndexOf('.') == -1)     //reformat
                    Version = Version + ".0";
                Version = "R" + Version;

                string CurVer = "";

                RegistryKey hkReg = LocalMach.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + Version);
                if (hkReg != null)
                {
                    CurVer = (string)hkReg.GetValue("CurVer");
                    if (!string.IsNullOrEmpty(CurVer))
                    {
                        // A CurVer that does not contain ProductVersion is discarded, so the
                        // subkey scan below can choose one that does.
                        if (CurVer.IndexOf(ProductVersion) < 0)
                            CurVer = "";
                    }
                }

                // The fallback takes the first subkey name containing ProductVersion, in the order
                // the registry lists them.
                if (string.IsNullOrEmpty(CurVer) && hkReg != null)
                {
                    string[] vers = hkReg.GetSubKeyNames();
                    if (vers != null)
                    {                        
                        foreach (string ver in vers)
                        {
                            if ((ver.IndexOf(ProductVersion) >= 0))
                            {
                                CurVer = ver;
                                break;
                            }
                        }
                    }
                }

                RegistryKey hkLocalReg =
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + Version + "\\" + CurVer);

                if (hkLocalReg != null)
                {
                    // A trailing backslash is added so callers can append file names, e.g.
                    // "C:\Apps\Cad" becomes "C:\Apps\Cad\". When the key exists, a null or empty
                    // value is returned unchanged.
                    string pathName = (string)hkLocalReg.GetValue("AcadLocation");
                    if (!string.IsNullOrEmpty(pathName) && pathName.Length > 1 && (!pathName.EndsWith(@"\")))
                        pathName = pathName + @"\";
                    return pathName;
                }
            }

            return null;
        }
    }
}
