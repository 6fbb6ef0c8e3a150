/*
 * Provides string constants used as configuration keys, and an adapter that presents a beam
 * reinforcement extension as a plugin host. The adapter declares no members of its own, so the
 * inherited members of the extension base class must satisfy the host interface.
 */
using REX.Common;
using System.CodeDom.Compiler;
using System.Resources;
using System.Runtime.Versioning;
using System.Windows.Forms;
using System.Xml.Schema;
using App.Host;
using PluginHosting;

namespace App.Configuration
{
    /// <summary>
    /// Every key value is lowercase except LcidKey, which is uppercase.
    /// </summary>
    internal struct ConfigKeys
    {
        public const string SettingsKey = "settings";

        public const string LanguagesKey = "languages";

        public const string RegionalsKey = "regionals";

        public const string ControlKey = "control";

        public const string ContextKey = "context";

        public const string VersionKey = "version";

        public const string RegionalKey = "regional";

        public const string CountryKey = "country";

        public const string LanguageKey = "language";

        public const string CountryCodeKey = "countrycode";

        public const string ListKey = "list";

        public const string NameKey = "name";

        public const string LcidKey = "LCID";

        public const string SupportedKey = "supported";

        public const string OptionListKey = "optionlist";
    }
}

namespace App.Extensions
{
    internal class ExtensionAdapter : BeamReinforcementExtension, IPluginHost
    {
        /// <summary>
        /// Only forwards the given extension to the base constructor.
        /// </summary>
        public ExtensionAdapter(REXExtension Extension) : base(Extension)
        {
        }
    }
}
