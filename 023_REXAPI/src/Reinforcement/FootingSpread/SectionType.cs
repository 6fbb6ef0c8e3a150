namespace REX.API.Reinforcement.FootingSpread
{
    /// <summary>
    /// Spread footing section kind; Other is zero and so is the default.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
    }
}
