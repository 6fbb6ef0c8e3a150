// Missing piece of REX.API, written from its uses in 002, 003, 016 and 024.
namespace REX.API.Steel
{
    /// <summary>
    /// Program a steel connection lives in. Revit, SOLRADEX and Robot are 0, 1 and 2, the values the
    /// connection extensions pick their factories by. Rebar names the BIM-host side and FemModel
    /// the analysis side of an element mapping, so they equal Revit and Robot. UNSPECIFIED is the
    /// state before the host is known; Node is the context new connection data starts in.
    /// </summary>
    public enum ESteelConnectionContext
    {
        Revit = 0,
        SOLRADEX = 1,
        Robot = 2,
        UNSPECIFIED = 3,
        Node = 4,
        Rebar = Revit,
        FemModel = Robot,
    }
}
