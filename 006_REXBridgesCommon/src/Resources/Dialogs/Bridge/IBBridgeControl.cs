/*
 * Exposes the BBridge behind a bridge dialog control.
 */
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    public interface IBBridgeControl
    {
        BBridge Bridge { get; }
    }
}
