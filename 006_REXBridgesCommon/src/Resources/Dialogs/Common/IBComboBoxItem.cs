/*
 * An edit-box item backed by a data source and a selected index, where Preset sets both in one
 * call.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public interface IBComboBoxItem : IBEditBoxItem
    {
        object DataSource { get; }
        int SelectedIndex { get; set; }
        void Preset(object dataSource, int selectedIndex);
    }
}
