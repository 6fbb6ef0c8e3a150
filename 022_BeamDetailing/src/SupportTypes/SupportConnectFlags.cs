namespace SupportTypes
{
    /// <summary>
    /// How a span joins its supports, as bit flags: callers test a value with
    /// (value &amp; flag) != 0. The automation reads the stored support connection of the geometry
    /// as these flags. SkZqs7Jkb is the name the analysis-program handler uses for None.
    /// </summary>
    [System.Flags]
    internal enum SupportConnectFlags
    {
        None = 0,
        SkZqs7Jkb = None,
        SpanSupport = 1,
        UpLeftExist = 2,
        UpRightExist = 4
    }
}
