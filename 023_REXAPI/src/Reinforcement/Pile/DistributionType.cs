namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Pile stirrup distribution: simple or multi; Simple is zero and so is the default.
    /// </summary>
    public enum DistributionType
    {
        Simple = 0,
        Multi = 1,
    }
}
