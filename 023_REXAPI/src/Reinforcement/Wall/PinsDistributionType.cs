namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Wall pin distributions; Free is zero and so is the default.
    /// </summary>
    public enum PinsDistributionType
    {
        Free = 0,
    }
}
