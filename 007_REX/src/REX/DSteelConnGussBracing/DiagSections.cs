namespace REX.DSteelConnGussBracing
{
    /// <summary>
    /// The diagonal pair a bars or connectors page and its picture manager work on: bars 1 and 3
    /// (diag13) or bars 2 and 4 (diag24).
    /// </summary>
    public enum DiagSections
    {
        diag13,
        diag24
    }
}
