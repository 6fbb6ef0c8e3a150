using Autodesk.REX.Common;
using REX.Common;

namespace REX.DReinfColumn
{
    /// <summary>
    /// Entry application object of the column reinforcement module: it creates the extension
    /// (ColumnReinforcement.Calculation.ColumnReinforcementExtension) and hands the REX framework its
    /// extension, texts and versions. DirectRevitAccess creates one and shows it.
    /// </summary>
    public class Application : REXApplication
    {
        private readonly ColumnReinforcement.Calculation.ColumnReinforcementExtension extension;

        public Application()
        {
            extension = new ColumnReinforcement.Calculation.ColumnReinforcementExtension(this);
        }

        public override REXExtension GetExtension()
        {
            return extension;
        }

        public override string GetText(string Name)
        {
            return extension.OnGetText(Name);
        }

        /// <summary>
        /// Returns the version string for each component kind; unknown kinds yield an empty string.
        /// </summary>
        public override string GetVersion(REXVersionType Version)
        {
            if (Version == REXVersionType.REX_VERSION_APP)
                return "1.0";
            if (Version == REXVersionType.REX_VERSION_CORE)
                return "1.5";
            if (Version == REXVersionType.REX_VERSION_REX || Version == REXVersionType.REX_VERSION_ROBOT || Version == REXVersionType.REX_VERSION_SCIA)
                return "1.0";
            return "";
        }
    }
}
