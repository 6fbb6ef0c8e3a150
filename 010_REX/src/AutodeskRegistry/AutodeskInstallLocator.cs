/*
 * Looks up installation folders in the Windows registry and returns null whenever a needed key or
 * value is missing. FindPathBin reads the PATHBIN value for a product under a fixed HKLM key.
 * FindAcadLocation turns an AutoCAD version code and flavor into that product's AcadLocation
 * folder: it takes the current-version hint from HKCU and reads the location itself from HKLM.
 */
using System;

namespace AutodeskRegistry
{
    internal static class AutodeskInstallLocator
    {
        public static string FindPathBin(string productName)
        {
            var clsid = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\Structural\SOLRADEX\RBCT");
            if (clsid != null)
            {
                var subkeys = clsid.GetSubKeyNames();
                if (subkeys != null)
                {
                    foreach (var sub in subkeys)
                    {
                        // Takes the first subkey whose name contains productName. Once a match is
                        // found the search ends there, even if its Directories key or PATHBIN
                        // value cannot be read.
                        if (sub.IndexOf(productName) >= 0)
                        {
                            Microsoft.Win32.RegistryKey key = clsid.OpenSubKey(sub + "\\Directories");
                            if (key == null)
                                break;

                            try
                            {
                                // A missing PATHBIN value yields null. A value that is not a
                                // string throws on the cast, and the catch turns that into a null
                                // result.
                                string path = (string)key.GetValue("PATHBIN");
                                return path;
                            }
                            catch
                            {
                                break;
                            }
                        }
                    }
                }
            }
            
            return null;
        }

        public static string FindAcadLocation(string versionCode, string flavor)
        {
            // versionCode can be ';' separated
            if (versionCode != null && versionCode.IndexOf(';') != -1)
            {
                string[] aParts = versionCode.Split(new char[] { ';' });
                if (aParts != null && aParts.Length > 0)
                {
                    foreach (string p in aParts)
                    {
                        // Each part is resolved on its own with the same flavor, and the first
                        // part that yields a location wins. The parts hold no ';', so the
                        // recursion is only one level deep.
                        string res = FindAcadLocation(p, flavor);
                        if (res != null) return res;
                    }
                }

                return null;
            }

            var clsid = Microsoft.Win32.Registry.CurrentUser;
            if (clsid != null && versionCode != null)
            {
                // A single code may carry its own flavor as "version:flavor", and that flavor
                // overrides the flavor argument.
                if (versionCode.IndexOf(':') != -1)
                {
                    string[] aCodeParts = versionCode.Split(new char[] { ':' });
                    if (aCodeParts != null && 2 <= aCodeParts.Length)
                    {
                        versionCode = aCodeParts[0];
                        flavor = aCodeParts[1];
                    }
                }

                // Normalizes the code to the registry key name, so "19" becomes "R19.0" and "19.1"
                // becomes "R19.1".
                if (versionCode.IndexOf('.') == -1) versionCode += ".0";
                versionCode = "R" + versionCode;
                string curver = "";
                Microsoft.Win32.RegistryKey key = clsid.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + versionCode);
                if (key != null)
                {
                    curver = (string)key.GetValue("CurVer");
                    // A CurVer that does not contain the requested flavor is discarded, so the
                    // subkey scan below can pick a matching product key instead.
                    if (!string.IsNullOrEmpty(curver) && curver.IndexOf(flavor) < 0) curver = "";
                }

                if (string.IsNullOrEmpty(curver) && key != null)
                {
                    var subkeys = key.GetSubKeyNames();
                    if (subkeys != null)
                    {
                        foreach (var sub in subkeys)
                        {
                            if (sub.IndexOf(flavor) >= 0)
                            {
                                curver = sub;
                                break;
                            }
                        }
                    }
                }

                // The product key is read from HKLM, although its name may have come from the HKCU
                // CurVer value or subkey scan.
                Microsoft.Win32.RegistryKey keyC = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + versionCode + @"\" + curver);
                if (keyC != null)
                {
                    string path = (string)keyC.GetValue("AcadLocation");
                    // Adds a trailing backslash so callers can append file names directly; a path
                    // of one character is returned as read.
                    if (!string.IsNullOrEmpty(path) && path.Length > 1 && !path.EndsWith("\\")) path += "\\";
                    return path;
                }
            }

            return null;
        }
    }
}
