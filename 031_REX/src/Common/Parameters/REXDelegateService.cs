namespace REX.Common.Parameters
{
  /// <summary>
  /// Service of delegate of REX extension plug-in;
  /// </summary>
  public delegate string DelegateGetExtensionName(REXExtensionNameContext nameContext);
}
