namespace REX.API.Reinforcement.Column
{
    /// <summary>
    /// Column dowel kinds. None to SplitRound take the codes 1 to 4 that the column extension
    /// stores; NoDowels, the API default, means the same as None.
    /// </summary>
    public enum DowelType
    {
        None = 1,
        NoDowels = None,
        Rectangular = 2,
        Round = 3,
        SplitRound = 4,
    }
}
