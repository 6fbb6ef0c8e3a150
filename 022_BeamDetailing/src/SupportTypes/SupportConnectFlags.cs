namespace SupportTypes
{
    /// <summary>
    /// How a span joins its supports, as bit flags: callers test a value with
    /// (value &amp; flag) != 0. The automation reads the stored support connection of the geometry
    /// as these flags.
    /// </summary>
    [System.Flags]
    internal enum SupportConnectFlags
    {
        None = 0,
        SpanSupport = 1,
        UpLeftExist = 2,
        UpRightExist = 4
    }
}
