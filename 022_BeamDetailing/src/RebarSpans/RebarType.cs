namespace RebarSpans
{
    /// <summary>
    /// The kind of a bar piece along the beam (a RebarSpan), as the section calculator passes it
    /// to the reinforcement pattern: FirstGroup for the pieces of the first bar groups, SecondGroup
    /// for those of the second groups and Intermediate for the intermediate pieces between them.
    /// </summary>
    internal enum RebarType
    {
        Intermediate = 0,
        SecondGroup = 1,
        FirstGroup = 2
    }
}
