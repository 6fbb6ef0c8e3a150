/*
 * Exposes the IBParameter behind a parameter dialog control.
 */
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public interface IBParameterControl
    {
        IBParameter Parameter { get; }
    }
}
