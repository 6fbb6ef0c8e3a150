namespace REX.Common
{

    /// <summary>
    /// Contains constants: REXVersion.DedicatedVersionName is the dedicated version name.
    /// </summary>
    public static class REXVersion
    {
        /// <summary>
        /// This is a const, so assemblies that reference it compile the value in and must be
        /// rebuilt if it changes.
        /// </summary>
        public const string DedicatedVersionName = "2010";
    }
}
