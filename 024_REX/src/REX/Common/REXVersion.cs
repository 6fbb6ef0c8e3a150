/*
 * Holds one constant naming the dedicated REX version as text.
 */
namespace REX.Common
{
    public static class REXVersion
    {
        public const string DedicatedVersionName = "2010";
    }
}
