namespace REX.Common
{
    /// <summary>
    /// Způsob zavření rozšíření.
    /// </summary>
    public enum REXCanCloseType
    {
        /// <summary>
        /// Close
        /// </summary>
        Close = 0,

        /// <summary>
        /// OK
        /// </summary>
        OK = 1,

        /// <summary>
        /// Check
        /// </summary>
        Check = 2,
    }
}
