/*
 * Defines the string constants used as resource keys, along with a dialog lifecycle handler whose
 * hooks do nothing. The only hooks with results, the data-loaded and clear steps, always report
 * success.
 */
using App.Dialogs;

namespace Configuration
{
    internal struct ResourceKeys
    {
        public const string Settings = "settings";
        public const string Languages = "languages";
        public const string Regionals = "regionals";
        public const string Control = "control";
        public const string Context = "context";
        public const string Version = "version";
        public const string Regional = "regional";
        public const string Country = "country";
        public const string Language = "language";
        public const string CountryCode = "countrycode";
        public const string List = "list";
        public const string Name = "name";
        public const string Lcid = "LCID";
        public const string Supported = "supported";
        public const string OptionList = "optionlist";
    }
}

namespace LifecycleHooks
{
    /// <summary>
    /// The dialog hooks are implemented explicitly, so callers can reach them only through an
    /// IDialogHandler reference.
    /// </summary>
    internal class LifecycleExtension : REX.Common.REXExtensionObject, IDialogHandler
    {
        public LifecycleExtension(REX.Common.REXExtension Extension) : base(Extension)
        {
        }

        void IDialogHandler.OnCreate()
        {
        }

        /// <summary>
        /// Returns true whether or not the loaded flag is set.
        /// </summary>
        bool IDialogHandler.OnDataLoaded(bool loaded)
        {
            return true;
        }

        void IDialogHandler.OnSetDialogs()
        {
        }

        void IDialogHandler.OnRun()
        {
        }

        /// <summary>
        /// Returns true unconditionally, so clearing never reports failure.
        /// </summary>
        bool IDialogHandler.OnClear()
        {
            return true;
        }

        void IDialogHandler.OnDataBack()
        {
        }
    }
}
