namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Beam support kinds; Null is zero and so is the default.
    /// </summary>
    public enum SupportType
    {
        Null = 0,
        End = 1,
        SpanEnd = 2,
        ContinuousSpan = 3,
    }
}
