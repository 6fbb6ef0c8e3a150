/*
 * Process bitness values that REXLibrary maps to "x86", "x64" or an empty string.
 */
namespace REX.Shared.Common
{
    public static class REXEnums
    {
        public enum ProcessArchitecture
        {
            x86 = 0,
            x64 = 1,
            Other = 2,
        }
    }
}
