namespace REX.API.Reinforcement.FootingSpread
{
    /// <summary>
    /// Shapes of the stirrups in the pier; Closed is zero and so is the default.
    /// </summary>
    public enum StirrupShape
    {
        Closed = 0,
    }
}
