namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Wall dowel kinds; NoDowels is zero and so is the default.
    /// </summary>
    public enum DowelType
    {
        NoDowels = 0,
    }
}
