namespace App.Views
{
    /// <summary>
    /// Plan is zero, so an uninitialised field reads as Plan.
    /// </summary>
    enum ViewKind
    {
        Plan = 0,
        Elevation = 1,
        Section = 2,
        Detail = 3,
        Isometric = 4,
        Schedule = 5,
        // The names below are those the callers use. The error list reads a missing hook type under
        // ProtocolError/ProtocolWarning, a missing bar under CheckLicense and a column not read under
        // ClientError, so the names that report them share those values.
        BarListEmpty = 7,
        CheckLicense = 7,
        ClientError = 8,
        HookListEmpty = 14,
        NoBarTypes = 7,
        NoHookTypes = 13,
        Position = 8,
        ProtocolError = 13,
        ProtocolWarning = 14
    }
}
