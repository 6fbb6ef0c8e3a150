namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Wall foot: rectangular or triangular; Rectangular is zero and so is the default.
    /// </summary>
    public enum FootShapeType
    {
        Rectangular = 0,
        Triangular = 1,
    }
}
