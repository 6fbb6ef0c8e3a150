/*
 * Declares a bolt-alignment enum and an interface for connection elements that expose a solid.
 */
using RX = REX.Common;

namespace REX.Common.Revit.Steel.Connections
{
    public enum EBoltAlign
    {
        Top,
        Bottom,
        Middle
    }

    public interface IConnectElement
    {
        REX.Common.Geometry.REXSolid GetSolid();
    }
}
