/*
 * Holds the settings read for one extension, such as name, version, options, languages, platform
 * and control mode. CheckOption and CheckLanguage test, ignoring case, whether a given name
 * appears anywhere inside the Options or Languages text.
 */
using System;

namespace REX.Common
{
    public class REXExtensionSettingsContext
    {
        /// <summary>
        /// One flag for each of the outer fields ControlMode and Parameters.
        /// </summary>
        public class REXReadStatus
        {
            public bool ControlMode = false;
            public bool Parameters = false;
        }

        /// <summary>
        /// CheckOption matches these members by their names, not by their numeric values.
        /// </summary>
        public enum OptionList : int
        {
            None = 0x1,
            Subscription = 0x2
        }

        public string Name;
        public string SubName;

        public string MinVersion;

        public string Options = "";
        public string Languages = "";

        public string Architecture = "";
        public string OperatingSystem = "";

        public bool Supported = false;
        public Autodesk.REX.Common.REXControlMode ControlMode;

        public bool Parameters = false;

        public REXReadStatus ReadStatus = new REXReadStatus();

        public REXExtensionSettingsContext()
        {
        }

        public bool CheckOption(OptionList Option)
        {
            if ((Options == null) || Options == "")
                return false;

            // Substring match: with Options "Subscription;Other", CheckOption(Subscription) finds
            // "subscription" and returns true. Null or empty Options returns false.
            if (Options.ToLower().IndexOf(Option.ToString().ToLower()) >= 0)
                return true;
            else
                return false;
        }

        public bool CheckLanguage(string Language)
        {
            if ((Languages == null) || Languages == "")
                return false;

            // Same case-insensitive substring test as CheckOption, applied to Languages.
            if (Languages.ToLower().IndexOf(Language.ToString().ToLower()) >= 0)
                return true;
            else
                return false;
        }
    }
}
