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

        /// <summary>
        /// Close, as some modules spell it (the default close type)
        /// </summary>
        None = Close,

        /// <summary>
        /// Close, as some modules spell it (the default close type)
        /// </summary>
        CanClose = Close,

        /// <summary>
        /// Close, as some modules spell it (the default close type)
        /// </summary>
        RUN = Close,
    }
}
