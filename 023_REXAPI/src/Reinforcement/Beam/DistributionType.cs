namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Stirrup distribution choices for beams; numeric values are explicit so stored values stay
    /// stable.
    /// </summary>
    public enum DistributionType
    {
        Simple = 0,
        BottomDense = 1,
        BothDense = 2,
        Free = 3,
    }
}
