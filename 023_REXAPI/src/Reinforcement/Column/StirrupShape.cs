namespace REX.API.Reinforcement.Column
{
    /// <summary>
    /// Column stirrup shapes. Rectangular to Circular take the shape codes 1 to 4 that the column
    /// extension stores; Closed, the API default, is zero.
    /// </summary>
    public enum StirrupShape
    {
        Closed = 0,
        Rectangular = 1,
        Polygonal = 2,
        Truss = 3,
        Circular = 4,
    }
}
