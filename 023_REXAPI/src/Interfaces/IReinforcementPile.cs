/*
 * Groups pile reinforcement into read-only geometry, main-bar, stirrup and
 * additional-reinforcement sections.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementPile
    {
        REX.API.Reinforcement.Pile.Geometry Geometry { get; }
        REX.API.Reinforcement.Pile.BarsMain BarsMain { get; }
        REX.API.Reinforcement.Pile.Stirrups Stirrups { get; }
        REX.API.Reinforcement.Pile.AdditionalReinforcement AdditionalReinforcement { get; }
    }
}
