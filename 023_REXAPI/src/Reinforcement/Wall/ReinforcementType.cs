namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Wall distribution bar layers; Double is zero and so is the default.
    /// </summary>
    public enum ReinforcementType
    {
        Double = 0,
    }
}
