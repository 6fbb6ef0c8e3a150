/*
 * One context element from a settings file, holding its attributes as raw strings and flags, with
 * case-insensitive substring checks on the option and language lists.
 */
using System;
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
    public class REXExtensionSettingsContext
    {
        public enum OptionList
        {
            None = 0x01, 
            Subscription = 0x02,
        }

        /// <summary>
        /// Each flag is true only when the matching attribute was present, so callers can tell
        /// defaults from explicit values.
        /// </summary>
        public class REXReadStatus
        {
            public bool ControlMode = false;
            public bool Parameters = false;
        }

        public string Name;
        public string SubName;
        public string MinVersion;
        public string Options = "";
        public string Languages = "";
        public string Architecture = "";
        public string OperatingSystem = "";

        public bool Supported;
        public REXControlMode ControlMode;
        public bool Parameters;

        public REXReadStatus ReadStatus = new REXReadStatus();

        /// <summary>
        /// Matches the option's enum name anywhere in Options, ignoring case. For example,
        /// "Subscription;X" gives true for Subscription. An empty or null Options gives false.
        /// </summary>
        public bool CheckOption(OptionList Option)
        {
            if (Options == null || Options == "") return false;
            if (Options.ToLower().IndexOf(Option.ToString().ToLower()) >= 0)
                return true;
            return false;
        }

        /// <summary>
        /// Same substring test against Languages. An empty list means no language matches.
        /// </summary>
        public bool CheckLanguage(string Language)
        {
            if (Languages == null || Languages == "") return false;
            if (Languages.ToLower().IndexOf(Language.ToString().ToLower()) >= 0)
                return true;
            return false;
        }
    }
}
