namespace REX.DReinfBeam
{
    /// <summary>
    /// How a support joins the beam. The values are bit flags: callers test a connection with
    /// (connection &amp; DOWN_SEPERATE) != 0, and NULL (no support, a cantilever end) is zero.
    /// Saved as an integer in the geometry data.
    /// </summary>
    [System.Flags]
    public enum TypeSupportConnect
    {
        NULL = 0,
        DOWN_SEPERATE = 1,
        DOWN_JOINT = 2,
        DOWN_INCLUDE = 4,
        CENTER_JOINT = 8
    }
}
