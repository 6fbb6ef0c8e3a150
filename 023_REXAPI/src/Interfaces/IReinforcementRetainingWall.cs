/*
 * Groups retaining-wall reinforcement into read-only sections whose property names differ from
 * their type names; for example, VerticalBars returns ReinfVertical.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementRetainingWall
    {
        REX.API.Reinforcement.RetainingWall.Geometry Geometry { get; }
        REX.API.Reinforcement.RetainingWall.ReinfVertical VerticalBars { get; }
        REX.API.Reinforcement.RetainingWall.ReinfKey KeyBars { get; }
        REX.API.Reinforcement.RetainingWall.ReinfShelf ShelfBars { get; }
        REX.API.Reinforcement.RetainingWall.ReinfDistributed DistributedBars { get; }
    }
}
