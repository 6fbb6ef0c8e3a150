namespace REX.API.Reinforcement.Wall
{
    /// <summary>
    /// Seismic reinforcement kinds of a wall; SingleStirrup is zero and so is the default.
    /// </summary>
    public enum SeismicType
    {
        SingleStirrup = 0,
    }
}
