namespace REX.API.Reinforcement.SlabOpening
{
    /// <summary>
    /// Constructional bars at a slab opening; Opened is zero and so is the default.
    /// </summary>
    public enum ConstructBarType
    {
        Opened = 0,
    }
}
