/*
 * Groups slab-corner reinforcement into read-only geometry plus separate top and bottom
 * reinforcement sections.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementSlabCorner
    {
        REX.API.Reinforcement.SlabCorner.Geometry Geometry { get; }
        REX.API.Reinforcement.SlabCorner.TopReinforcement TopReinforcement { get; }
        REX.API.Reinforcement.SlabCorner.BottomReinforcement BottomReinforcement { get; }
    }
}
