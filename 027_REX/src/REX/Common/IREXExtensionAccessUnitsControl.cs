/*
 * Update has the same signature as IREXExtensionAccess.Update, so one method can serve both.
 */
namespace REX.Common
{
    public interface IREXExtensionAccessUnitsControl
    {
        bool Setup();
        void Update();
    }
}
