/*
 * Adds Detach; repeating IREXExtensionAccess in the base list is redundant.
 */
namespace REX.Common
{
    public interface IREXExtensionAccess3 : IREXExtensionAccess, IREXExtensionAccess2
    {
        void Detach();
    }
}
