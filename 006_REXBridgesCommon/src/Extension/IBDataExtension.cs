/*
 * Gives a REX extension access to its IBData store.
 */
using REX.Common;

namespace REX.Bridges.Common.Extension
{
    public interface IBDataExtension : IREXExtension
    {
        IBData Data { get; }
    }
}
