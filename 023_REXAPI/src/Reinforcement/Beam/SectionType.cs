namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Beam section kind; Other is zero and so is the default. Rectangular, the spelling the beam
    /// extension uses, equals Rectangle.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
        Rectangle = 1,
        Rectangular = Rectangle,
    }
}
