/*
 * Lets an object report an associated System.Type value.
 */
namespace REX.Bridges.Common.Utilities
{
    public interface IBType
    {
        System.Type Type { get; }
    }
}
