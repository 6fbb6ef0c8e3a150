namespace RebarSpans
{
    /// <summary>
    /// The kind of a bar piece along the beam (a RebarSpan), as the section calculator passes it
    /// to the reinforcement pattern, under the names the calculator uses: x0hHpooSn for the pieces
    /// of the first bar groups, tUPIyd25v for those of the second groups and NHFBIr390 for the
    /// intermediate pieces between them.
    /// </summary>
    internal enum RebarType
    {
        NHFBIr390 = 0,
        tUPIyd25v = 1,
        x0hHpooSn = 2
    }
}
