namespace REX.API.Reinforcement.FootingCont
{
    /// <summary>
    /// Dowel kinds of a continuous footing; UShaped is zero and so is the default.
    /// </summary>
    public enum DowelType
    {
        UShaped = 0,
    }
}
