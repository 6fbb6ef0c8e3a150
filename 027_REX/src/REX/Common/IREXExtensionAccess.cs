/*
 * Four lifecycle calls, with Create and Destroy returning bool.
 */
namespace REX.Common
{
    public interface IREXExtensionAccess
    {
        void Initialize();
        bool Create();
        void Update();
        bool Destroy();
    }
}
