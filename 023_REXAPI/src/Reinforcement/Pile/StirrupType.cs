namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Pile stirrups: spiral or orthogonal; Spiral is zero and so is the default.
    /// </summary>
    public enum StirrupType
    {
        Spiral = 0,
        Orthogonal = 1,
    }
}
