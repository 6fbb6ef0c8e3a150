/*
 * Groups wall reinforcement into read-only geometry, distribution bars, dowels, pins and seismic
 * reinforcement, each typed from the Wall namespace.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementWall
    {
        REX.API.Reinforcement.Wall.Geometry Geometry { get; }
        REX.API.Reinforcement.Wall.DistributionBars DistributionBars { get; }
        REX.API.Reinforcement.Wall.Dowel Dowel { get; }
        REX.API.Reinforcement.Wall.Pins Pins { get; }
        REX.API.Reinforcement.Wall.SeismicReinforcement SeismicReinforcement { get; }
    }
}
