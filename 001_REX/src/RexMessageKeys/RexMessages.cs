/*
 * Holds string keys for localized messages and returns their text from a system object's
 * resources; callers pass one of these constants as the key.
 */
namespace RexMessageKeys
{
    internal static class RexMessages
    {
        public const string RsaProtectionFail = "REXRSAProtectionFail";
        public const string MainContextBadVersion = "REXMainContextBadVersion";
        public const string MainContextNotSupported = "REXMainContextNotSupported";
        public const string ProgressLoad = "REXProgressLoad";
        public const string ParametersBinding = "REXParametersBinding";
        public const string MessageNewerExtensionData = "REXMessageNewerExtensionData";
        public const string LevelLow = "REXLevelLow";
        public const string LevelHi = "REXLevelHi";
        public const string LevelFree = "REXLevelFree";
        public const string Initialization = "REXInitialization";
        public const string FileFilter = "REXFileFilter";
        public const string ErrorFileFilter = "REXErrorFileFilter";

        /// <summary>
        /// Возвращает локализованный текст по ключу.
        /// </summary>
        public static string GetText(Autodesk.REX.Common.IREXSystem e, string m)
        {
            // Nothing is cached: each call asks e.Resources again, so the text follows whatever
            // resources the system object holds at that moment.
            return e.Resources.Text(m);
        }
    }
}
