/*
 * Lists resource text keys, each equal to its own identifier, and fetches localized text for a key
 * through an IREXSystem's Resources.
 */
using Autodesk.REX.Common;

namespace REX.Shared.Common 
{
    public static class REXTexts
    {
        //errors
        public const string REXRSAProtectionFail = "REXRSAProtectionFail";
        public const string REXMainContextBadVersion = "REXMainContextBadVersion";
        public const string REXMainContextNotSupported = "REXMainContextNotSupported";

        // progresses
        public const string REXProgressLoad = "REXProgressLoad";

        // noun
        public const string REXParametersBinding = "REXParametersBinding";
        public const string REXMessageNewerExtensionData = "REXMessageNewerExtensionData";
        public const string REXLevelLow = "REXLevelLow";
        public const string REXLevelHi = "REXLevelHi";
        public const string REXLevelFree = "REXLevelFree";
        public const string REXInitialization = "REXInitialization";
        public const string REXFileFilter = "REXFileFilter";
        public const string REXErrorFileFilter = "REXErrorFileFilter";
        
        /// <summary>
        /// The parameter named System hides the System namespace inside this method; the lookup is
        /// fully delegated to System.Resources.Text.
        /// </summary>
        public static string GetSystemText(IREXSystem System, string TextName)
        {
            return System.Resources.Text(TextName);
        }
    }
}
