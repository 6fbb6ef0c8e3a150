/*
 * Groups wall-corner reinforcement into read-only geometry plus horizontal and longitudinal bar
 * sections.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementWallCorner
    {
        REX.API.Reinforcement.WallCorner.Geometry Geometry { get; }
        REX.API.Reinforcement.WallCorner.HorizontalBars HorizontalBars { get; }
        REX.API.Reinforcement.WallCorner.LongitudinalBars LongitudinalBars { get; }
    }
}
