/*
 * Narrows a control's element to the subtype T and adds the extension-control contract.
 */
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public interface IBElementControl<T> : IBElementControl, IBExtensionControl where T : BElement
    {
        T Element { get; }
    }
}
