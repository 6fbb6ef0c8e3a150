namespace REX.API.Reinforcement.FootingCont
{
    /// <summary>
    /// Continuous footing section kind; Other is zero and so is the default.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
    }
}
