/*
 * Holds two language flags: Valid starts false, Supported true.
 */
namespace REX.Common
{
    public class REXExtensionSettingsLanguages
    {
        public bool Valid = false;
        public bool Supported = true;

    }
}
