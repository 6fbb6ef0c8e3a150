namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Pile cap section: square or rectangular; Other, the default, is zero.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
        Square = 1,
        Rectangular = 2,
    }
}
