/*
 * Groups spread-footing reinforcement into read-only sections: geometry, bottom bars, top bars,
 * dowels and pier stirrups, each typed from the FootingSpread namespace.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementFootingSpread
    {
        REX.API.Reinforcement.FootingSpread.Geometry Geometry { get; }
        REX.API.Reinforcement.FootingSpread.BottomBars BottomBars { get; }
        REX.API.Reinforcement.FootingSpread.TopBars TopBars { get; }
        REX.API.Reinforcement.FootingSpread.Dowels Dowels { get; }
        REX.API.Reinforcement.FootingSpread.StirrupsInThePier StirrupsInThePier { get; }
    }
}
