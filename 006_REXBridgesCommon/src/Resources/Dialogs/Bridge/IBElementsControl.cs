/*
 * Describes a named control that reports its currently selected element control.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public interface IBElementsControl
    {
        string Name { get; }
        IBElementControl SelectedElementControl { get; }
    }
}
