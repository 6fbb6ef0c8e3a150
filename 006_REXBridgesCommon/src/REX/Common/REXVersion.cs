namespace REX.Common
{
    /// <summary>
    /// This class establishes an enumeration of types of REX versions.
    /// </summary>
    public static class REXVersion
    {
        /// <summary>
        /// 与此版本程序集相关的AutoCAD或Civil3D版本号
        /// </summary>
        public const string DedicatedVersionName = "2011";
    }
}
