/*
 * Declares an empty static class; it adds no extension methods.
 */
namespace REX.Common
{
    public static class DictionaryExtensions
    {

    }
}
