/*
 * Registry lookups that locate installation folders. GetCurrentSOLRADEXPath scans subkeys of a
 * fixed LocalMachine key for a name containing the version and reads its PATHBIN value.
 * GetCurrentAcadPath accepts a version string that may be a ';' list or carry a ':' override,
 * finds the current release subkey under CurrentUser, then reads the install location from the
 * matching LocalMachine key. Both return null when nothing is found.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
	public static class REXCooperation
	{
		public static string GetCurrentSOLRADEXPath(string VersionName)
		{
			RegistryKey akey1 = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\Structural\SOLRADEX\RBCT");
            if (akey1 != null)
            {
                // Only the first subkey whose name contains VersionName is examined. A missing
                // Directories key or a non-string value stops the search with null instead of
                // trying later subkeys.
                foreach (string keyName in akey1.GetSubKeyNames())
                {
                    if (keyName.IndexOf(VersionName) >= 0)
                    {
                        RegistryKey akey2 = akey1.OpenSubKey(keyName + @"\Directories");
                        if (akey2 == null)
                            break;
                        try
                        {
                            return (string)akey2.GetValue("PATHBIN");
                        }
                        catch
                        {
                            break;
                        }
                    }
                }
            }
			return null;
		}

        public static string GetCurrentAcadPath(string Version, string ProductVersion)
        {
            // Множество
            if (Version != null && Version.IndexOf(';') != -1)
            {
                string[] Versions = Version.Split(';');
                if (Versions != null && Versions.Length > 0)
                {
                    foreach (string VersionName in Versions)
                    {
                        string Path = GetCurrentAcadPath(VersionName, ProductVersion);
                        if (Path != null)
                            return Path;
                    }
                }
                return null;
            }

            // Despite the variable name, the release lookup reads CurrentUser, and only the final
            // location read uses LocalMachine.
            RegistryKey hklm = Registry.CurrentUser;
            if (hklm != null && Version != null)
            {
                // Особое указание для конкретной версии
                if (Version.IndexOf(':') != -1)
                {
                    string[] Versions = Version.Split(':');
                    if (Versions != null && Versions.Length >= 2)
                    {
                        Version = Versions[0];
                        ProductVersion = Versions[1];
                    }
                }

                // Нормализация входящего параметра
                if (Version.IndexOf('.') == -1)
                    Version += ".0";
                Version = "R" + Version;



                // Ключ конкретного ACADa
                string CurrentVersion = "";
                RegistryKey VersionKey = hklm.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + Version);
                if (VersionKey != null)
                {
                    CurrentVersion = (string)VersionKey.GetValue("CurVer");
                    // CurVer is kept only if it contains ProductVersion. Otherwise the subkey scan
                    // below picks the first subkey name that does.
                    if (!string.IsNullOrEmpty(CurrentVersion) && (CurrentVersion.IndexOf(ProductVersion) < 0))
                        CurrentVersion = "";

                }

                // Если не нашли на верхнем уровне, ищем в подключах
                if (string.IsNullOrEmpty(CurrentVersion) && VersionKey != null)  
                {
                    string[] SubVersions = VersionKey.GetSubKeyNames();
                    if (SubVersions != null)
                    {
                        foreach (String SubVersion in SubVersions)
                        {
                            if (SubVersion.IndexOf(ProductVersion) >= 0)
                            {
                                CurrentVersion = SubVersion;
                                break;
                            }
                        }
                    }
                }


                RegistryKey CurrentVersionKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Autodesk\AutoCAD\" + Version + "\\" + CurrentVersion);
                if (CurrentVersionKey != null)
                {
                    string Path = (string)CurrentVersionKey.GetValue("AcadLocation");
                    // Appends a trailing backslash to locations longer than one character. Null or
                    // empty values are returned unchanged.
                    if (!string.IsNullOrEmpty(Path) && Path.Length > 1 && !Path.EndsWith(@"\"))
                        Path = Path + @"\";
                    return Path;
                }

            }
            return null;
        }
    }
}
