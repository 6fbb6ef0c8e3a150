namespace REX.API.Reinforcement.SlabOpening
{
    /// <summary>
    /// Corner bars at a slab opening; Single is zero and so is the default.
    /// </summary>
    public enum CornerBarType
    {
        Single = 0,
    }
}
