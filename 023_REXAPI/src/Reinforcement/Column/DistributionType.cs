namespace REX.API.Reinforcement.Column
{
    /// <summary>
    /// Column stirrup distributions. None to Circular take the codes 1 to 3 that the column
    /// extension stores; Simple, the API default, is zero.
    /// </summary>
    public enum DistributionType
    {
        Simple = 0,
        None = 1,
        Rectangular = 2,
        Circular = 3,
    }
}
