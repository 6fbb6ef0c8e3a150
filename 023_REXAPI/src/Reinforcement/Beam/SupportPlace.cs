namespace REX.API.Reinforcement.Beam
{
    /// <summary>
    /// Side of the beam a support stands on. Null, the default, is what the beam extension tests as
    /// Undefined, so the two are equal.
    /// </summary>
    public enum SupportPlace
    {
        Null = 0,
        Undefined = Null,
        RightSide = 1,
    }
}
