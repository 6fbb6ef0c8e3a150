namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Marks the elements the hosts create as objects of their own (supports, bearings, decks, roadways, barriers, haunches).
    /// </summary>
    public interface IBCreatableElement
    {
    }
}
