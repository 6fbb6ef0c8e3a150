namespace REX.API.Reinforcement.WallCorner
{
    /// <summary>
    /// Horizontal bars at a wall corner; Type1 is zero and so is the default.
    /// </summary>
    public enum HorizontalType
    {
        Type1 = 0,
    }
}
