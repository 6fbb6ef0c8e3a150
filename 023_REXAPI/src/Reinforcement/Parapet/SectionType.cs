namespace REX.API.Reinforcement.Parapet
{
    /// <summary>
    /// Parapet section kind; Other is zero and so is the default.
    /// </summary>
    public enum SectionType
    {
        Other = 0,
    }
}
