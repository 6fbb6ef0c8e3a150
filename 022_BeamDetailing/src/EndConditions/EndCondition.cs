namespace EndConditions
{
    /// <summary>
    /// Which end of a bar a hook or an anchorage belongs to.
    /// </summary>
    internal enum EndCondition
    {
        Start = 0,
        End = 1
    }
}
