/*
 * Holds shared enums; ProcessArchitecture separates x86, x64 and any other process.
 */
namespace REX.Common
{
  internal static class REXEnums
  {
    public enum ProcessArchitecture { x86, x64, Other };
  }
}
