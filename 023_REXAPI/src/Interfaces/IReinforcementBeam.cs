/*
 * Groups beam reinforcement into read-only sections: geometry, stirrups and their distribution,
 * main and additional bars, and reinforcement areas.
 */
namespace REX.API.Interfaces
{
    public interface IReinforcementBeam
    {
        REX.API.Reinforcement.Beam.Geometry Geometry { get; }
        REX.API.Reinforcement.Beam.Stirrups Stirrups { get; }
        REX.API.Reinforcement.Beam.BarsMain BarsMain { get; }
        /// <summary>
        /// Top and bottom additional bars share the BarsAdditional type and differ only in which
        /// property holds them.
        /// </summary>
        REX.API.Reinforcement.Beam.BarsAdditional BarsAdditionalTop { get; }
        REX.API.Reinforcement.Beam.BarsAdditional BarsAdditionalBottom { get; }
        REX.API.Reinforcement.Beam.StirrupsDistribution StirrupsDistribution { get; }
        REX.API.Reinforcement.Beam.ReinforcementAreas ReinforcementAreas { get; }
    }
}
