namespace REX.API.Reinforcement.Parapet
{
    /// <summary>
    /// Parapet reinforcement kinds; Type1 is zero and so is the default.
    /// </summary>
    public enum ReinforcementType
    {
        Type1 = 0,
    }
}
