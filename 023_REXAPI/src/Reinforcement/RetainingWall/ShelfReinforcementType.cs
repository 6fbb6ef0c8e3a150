namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Shelf reinforcement: straight or closed; Straight is zero and so is the default.
    /// </summary>
    public enum ShelfReinforcementType
    {
        Straight = 0,
        Closed = 1,
    }
}
