namespace REX.API.Reinforcement.SlabCorner
{
    /// <summary>
    /// Shape of slab corner bars; OneSect is zero and so is the default.
    /// </summary>
    public enum BarShape
    {
        OneSect = 0,
    }
}
