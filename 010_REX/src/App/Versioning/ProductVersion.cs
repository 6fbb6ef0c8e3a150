/*
 * Maps a host application's version name to a product name by a case-insensitive substring search.
 */
using System;
using System.Linq;
using Autodesk.Revit;
using Autodesk.Revit.ApplicationServices;

namespace App.Versioning
{
    class ProductVersion
    {
        public static string GetProductFromApplication(Application app)
        {
            return GetProductFromVersion(app.VersionName);
        }

        public static string GetProductFromVersion(string version)
        {
            string sv = version.ToLower();
            // The checks run in order, so a name containing both "Structure" and "MEP" yields
            // "Structure". A name matching none of them yields an empty string.
            if (sv.Contains("Structure".ToLower()))
                return "Structure";
            if (sv.Contains("Architecture".ToLower()))
                return "Architecture";
            if (sv.Contains("MEP".ToLower()))
                return "MEP";
            return "";
        }
    }
}
