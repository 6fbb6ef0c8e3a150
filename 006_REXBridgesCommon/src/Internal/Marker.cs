/*
 * Declares an empty internal class Marker in the Internal namespace.
 */
namespace Internal
{
    internal class Marker
    {
    }
}
