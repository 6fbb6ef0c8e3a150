/*
 * Gathers configuration key names as compile-time string constants, so each caller gets the exact
 * text, such as "families", "language" or "metric".
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Xml.XPath;
using System.Xml.Xsl;

namespace App.Config
{
    struct ConfigKeys
    {
        public const string Families = "families";
        /// <summary>
        /// Spelled "familly" in both name and value; use it exactly as it stands.
        /// </summary>
        public const string Familly = "familly";
        public const string Rebar = "rebar";

        public const string Language = "language";
        public const string UnitSystem = "unitsystem";

        public const string Name = "name";
        public const string Metric = "metric";
        public const string Imperial = "imperial";
        public const string Description = "description";
    }

}
