namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Vertical reinforcement kinds; ReinfType1 is zero and so is the default.
    /// </summary>
    public enum VerticalReinforcementType
    {
        ReinfType1 = 0,
    }
}
