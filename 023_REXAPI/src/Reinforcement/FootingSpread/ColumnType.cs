namespace REX.API.Reinforcement.FootingSpread
{
    /// <summary>
    /// Kind of column on a spread footing; Null is zero and so is the default.
    /// </summary>
    public enum ColumnType
    {
        Null = 0,
    }
}
