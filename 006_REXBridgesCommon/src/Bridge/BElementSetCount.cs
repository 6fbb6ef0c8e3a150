namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// A BElementSet depends on the count of elements that it contains.
    /// </summary>
    public enum BElementSetCount
    {
        /// <summary>
        /// A set of one element.
        /// </summary>
        One,
        /// <summary>
        /// A set of two elements.
        /// </summary>
        Two
    }
}
