namespace REX.API.Reinforcement.Column
{
    /// <summary>
    /// Column section kind; Other is zero and so is the default.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
    }
}
