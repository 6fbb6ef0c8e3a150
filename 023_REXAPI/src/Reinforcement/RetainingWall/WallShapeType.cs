namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Wall section: rectangular or triangular; Rectangular is zero and so is the default.
    /// </summary>
    public enum WallShapeType
    {
        Rectangular = 0,
        Triangular = 1,
    }
}
