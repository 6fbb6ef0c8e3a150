namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Reinforcement at wall edges; Simple is zero and so is the default.
    /// </summary>
    public enum ReinforcementEdgeType
    {
        Simple = 0,
    }
}
