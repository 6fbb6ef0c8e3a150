namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Reinforcement of the main bar bundles; Single is zero and so is the default.
    /// </summary>
    public enum ReinforcementType
    {
        Single = 0,
    }
}
