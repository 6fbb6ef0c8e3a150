/*
 * Chooses which kind of extension text a DelegateGetExtensionName callback returns.
 */
namespace REX.Common
{
  public enum REXExtensionNameContext
  {
    Name,
    DataSerialization,
    Icon,
    Level,
    About,
    Help,
    FileName,
    Description
  }
}
