namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Beam stirrup shapes. Closed, the API default, is zero; the four others follow the beam
    /// extension's design modes Default0 to Default3 (First, Second, Free, Special).
    /// </summary>
    public enum StirrupShape
    {
        Closed = 0,
        First_Shape = 1,
        Second_Shape = 2,
        Free_Shape = 3,
        Special_Shape = 4,
    }
}
