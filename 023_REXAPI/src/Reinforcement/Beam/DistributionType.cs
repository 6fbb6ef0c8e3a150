namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Stirrup distribution choices for beams; numeric values are explicit so stored values stay
    /// stable. FreeDistribution, the beam extension's spelling, equals Free; SpacingAndLength,
    /// FreeDistributionSymetric and Undefined are the other kinds that extension reads and writes.
    /// </summary>
    public enum DistributionType
    {
        Simple = 0,
        BottomDense = 1,
        BothDense = 2,
        Free = 3,
        FreeDistribution = Free,
        SpacingAndLength = 4,
        FreeDistributionSymetric = 5,
        Undefined = 6,
    }
}
