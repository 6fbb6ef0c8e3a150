/*
 * Groups pile-cap reinforcement into read-only geometry plus four bar sets: main bottom, main top,
 * circumferential and diagonal.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementPileCap
    {
        REX.API.Reinforcement.PileCap.Geometry Geometry { get; }
        REX.API.Reinforcement.PileCap.MainBottomBars MainBottomBars { get; }
        REX.API.Reinforcement.PileCap.MainTopBars MainTopBars { get; }
        REX.API.Reinforcement.PileCap.CircumferentialBars CircumferentialBars { get; }
        REX.API.Reinforcement.PileCap.DiagonalBars DiagonalBars { get; }
    }
}
