/*
 * Groups FootingCont reinforcement into read-only geometry, main-bar, longitudinal-bar and
 * dowel-bar sections from the FootingCont namespace.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementFootingCont
    {
        REX.API.Reinforcement.FootingCont.Geometry Geometry { get; }
        REX.API.Reinforcement.FootingCont.MainBars MainBars { get; }
        REX.API.Reinforcement.FootingCont.LongitudinalBars LongitudinalBars { get; }
        REX.API.Reinforcement.FootingCont.DowelBars DowelBars { get; }
    }
}
