namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Provides value for BElement parent.
    /// </summary>
    public interface IBElementChild<T>
    {
        /// <summary>
        /// Gets the BElement parent.
        /// </summary>
        T Parent { get; }
    }
}
