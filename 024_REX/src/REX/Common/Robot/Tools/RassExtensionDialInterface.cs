/*
 * Declares three parameterless setup steps, for layout, dialog and data, that implementers
 * provide.
 */
namespace REX.Common.Robot.Tools
{
    public interface RassExtensionDialInterface
    {
        void SetLayout();

        void SetDialog();

        void SetData();
    }
}
