/*
 * Reads and writes a grid cell's value by row index and returns a success flag on write.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public interface IBDataGridViewCell
    {
        object GetValue(int rowIndex);
        bool SetValue(int rowIndex, object value);
    }
}
