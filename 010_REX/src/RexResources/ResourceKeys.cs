/*
 * Holds the lookup keys of the startup, protection, progress and file-filter messages, and fetches
 * their text from the system's resource table.
 */
using Autodesk.REX.Common;

namespace RexResources
{
  internal static class ResourceKeys
  {
    public const string RsaProtectionFailKey = "REXRSAProtectionFail";
    public const string MainContextBadVersionKey = "REXMainContextBadVersion";
    public const string MainContextNotSupportedKey = "REXMainContextNotSupported";
    public const string ProgressLoadKey = "REXProgressLoad";
    public const string ParametersBindingKey = "REXParametersBinding";
    public const string NewerExtensionDataKey = "REXMessageNewerExtensionData";
    public const string LevelLowKey = "REXLevelLow";
    public const string LevelHighKey = "REXLevelHi";
    public const string LevelFreeKey = "REXLevelFree";
    public const string InitializationKey = "REXInitialization";
    public const string FileFilterKey = "REXFileFilter";
    public const string ErrorFileFilterKey = "REXErrorFileFilter";

    /// <summary>
    /// Passes the key unchanged to the resource table and returns whatever text that table holds
    /// for it.
    /// </summary>
    public static string GetText(IREXSystem system, string key)
    {
      return system.Resources.Text(key);
    }
  }
}
