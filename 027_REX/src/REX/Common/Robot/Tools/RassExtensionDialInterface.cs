/*
 * Three setters for layout, dialog and data, with no parameters or results.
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
