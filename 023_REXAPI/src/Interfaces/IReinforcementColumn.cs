/*
 * Groups column reinforcement into read-only geometry, stirrup, bar and reinforcement-area
 * sections.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementColumn
    {
        REX.API.Reinforcement.Column.Geometry Geometry { get; }
        REX.API.Reinforcement.Column.Stirrup Stirrup { get; }
        REX.API.Reinforcement.Column.Bars Bars { get; }
        REX.API.Reinforcement.Column.ReinforcementAreas ReinforcementAreas { get; }
    }
}
