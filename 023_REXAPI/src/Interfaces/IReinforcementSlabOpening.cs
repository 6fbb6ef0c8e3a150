/*
 * Groups slab-opening reinforcement into read-only geometry plus main, constructional and corner
 * bar sections from the SlabOpening namespace.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementSlabOpening
    {
        REX.API.Reinforcement.SlabOpening.Geometry Geometry { get; }
        REX.API.Reinforcement.SlabOpening.MainBars MainBars { get; }
        REX.API.Reinforcement.SlabOpening.ConstructionalBars ConstructionalBars { get; }
        REX.API.Reinforcement.SlabOpening.CornerBars CornerBars { get; }
    }
}
