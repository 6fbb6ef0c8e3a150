namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Beam section kind; Other is zero and so is the default.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
        Rectangle = 1,
    }
}
