namespace REX.API.Reinforcement.FootingCont
{
    /// <summary>
    /// Course of a continuous footing: Line for Geometry, Arc for GeometryArc.
    /// </summary>
    public enum CurveType
    {
        Line = 0,
        Arc = 1,
    }
}
