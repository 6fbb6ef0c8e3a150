/*
 * Adds an Event method that takes a REXAccess.REXAccessEvent and returns bool.
 */
namespace REX.Common
{
    public interface IREXExtensionAccess2 : IREXExtensionAccess
    {
        bool Event(REXAccess.REXAccessEvent Ev);
    }
}
