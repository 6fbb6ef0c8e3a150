namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Kind of piles under a pile cap; Null is zero and so is the default.
    /// </summary>
    public enum PileType
    {
        Null = 0,
    }
}
