namespace REX.API.Reinforcement.SlabCorner
{
    /// <summary>
    /// Slab corner reinforcement kinds; Cross is zero and so is the default.
    /// </summary>
    public enum ReinforcementType
    {
        Cross = 0,
    }
}
