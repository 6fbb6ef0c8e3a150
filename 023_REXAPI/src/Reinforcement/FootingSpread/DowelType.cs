namespace REX.API.Reinforcement.FootingSpread
{
    /// <summary>
    /// Dowel kinds of a spread footing; UShaped is zero and so is the default.
    /// </summary>
    public enum DowelType
    {
        UShaped = 0,
    }
}
