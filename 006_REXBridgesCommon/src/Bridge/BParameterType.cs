namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// The types of an <see cref="IBParameter"/>.
    /// </summary>
    public enum BParameterType
    {
        /// <summary>
        /// An IBParameter which holds length data.
        /// </summary>
        Length,
        /// <summary>
        /// An IBParameter which holds angle data.
        /// </summary>
        Angle,
        /// <summary>
        /// An IBParameter which holds slope data.
        /// </summary>
        Slope,
        /// <summary>
        /// An IBParameter which holds digit data.
        /// </summary>
        Number,
        /// <summary>
        /// An IBParameter which holds digit data.
        /// </summary>
        Integer
    }
}
