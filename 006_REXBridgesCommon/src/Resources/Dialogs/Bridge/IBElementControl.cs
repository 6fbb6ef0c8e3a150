/*
 * Describes a named dialog control that is bound to one BElement.
 */
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public interface IBElementControl
    {
        string Name { get; }
        BElement Element { get; }
    }
}
