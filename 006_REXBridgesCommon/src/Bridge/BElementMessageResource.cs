using REX.Bridges.Common.Resources;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// The message resource categories.
    /// </summary>
    public enum BElementMessageResource
    {
        /// <summary>
        /// No messages.
        /// </summary>
        None
    }
}
