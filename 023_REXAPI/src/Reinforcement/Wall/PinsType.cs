namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Wall pin kinds; Single is zero and so is the default.
    /// </summary>
    public enum PinsType
    {
        Single = 0,
    }
}
