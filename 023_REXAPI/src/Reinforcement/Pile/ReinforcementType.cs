namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Main bars of a pile: single or double; Single is zero and so is the default.
    /// </summary>
    public enum ReinforcementType
    {
        Single = 0,
        Double = 1,
    }
}
