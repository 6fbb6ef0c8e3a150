using System;

namespace REX.Common
{
    internal static class REXVersionSupport
    {
        #region Version

        /// <summary>
        /// Create version from current executing assembly without build series.
        /// </summary>
        /// <returns>Converted version from executing assembly.</returns>
        public static string GetExecutingAssemblyVersion()
        {
            return GetExecutingAssemblyVersion(false);
        }

        /// <summary>
        /// Create version from current executing assembly with build series if requested.
        /// </summary>
        /// <returns>Converted version from executing assembly.</returns>
        public static string GetExecutingAssemblyVersion(bool Build)
        {
            return GetVersionString(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version, Build);
        }

        /// <summary>
        /// Create version from Version object without build series.
        /// </summary>
        /// <returns>Converted version from executing assembly.</returns>
        public static string GetVersionString(System.Version Ver)
        {
            return GetVersionString(Ver, false);
        }

        /// <summary>
        /// Create version as string from Version object.
        /// </summary>
        /// <param name="Ver">Version object to create string.</param>
        /// <param name="Build">Use build series if true.</param>
        /// <returns>Returns string version.</returns>
        public static string GetVersionString(System.Version Ver, bool Build)
        {
            string ver;

            ver = Ver.Major.ToString() + "." + Ver.Minor.ToString();
            if (Ver.Build != 0) ver = ver + "." + Ver.Build.ToString();
            if (Build && Ver.Revision != 0) ver = ver + "." + Ver.Revision.ToString();

            return ver;
        }

        /// <summary>
        /// Returns Version object as double without build series.
        /// </summary>
        /// <param name="Ver">Version object.</param>
        /// <returns>Returns double version.</returns>
        public static double GetVersionDouble(System.Version Ver)
        {
            // Only major.minor is used: 3.12 becomes the double 3.12, so minor 12 sorts below
            // minor 2 (3.2) when compared as numbers.
            return GetVersionDouble(Ver.Major.ToString() + "." + Ver.Minor.ToString());
        }

        /// <summary>
        /// Returns string version as double.
        /// </summary>
        /// <param name="Ver">String versio to convert.</param>
        /// <returns>Returns double version.</returns>
        public static double GetVersionDouble(string Ver)
        {
            // A fixed en-US culture keeps '.' as the decimal separator whatever the user's locale
            // is; a malformed string throws.
            return Convert.ToDouble(Ver, new System.Globalization.CultureInfo("en-US", false).NumberFormat);
        }

        #endregion
    }
}
