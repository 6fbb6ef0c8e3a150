/*
 * Splits parapet reinforcement into a read-only geometry section and a single Reinforcement
 * section.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementParapet
    {
        REX.API.Reinforcement.Parapet.Geometry Geometry { get; }
        REX.API.Reinforcement.Parapet.Reinforcement Reinforcement { get; }
    }
}
