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
        // The names below are those the callers use; each has a value of its own.
        BarListEmpty = 6,
        CheckLicense = 7,
        ClientError = 8,
        HookListEmpty = 9,
        NoBarTypes = 10,
        NoHookTypes = 11,
        Position = 12,
        ProtocolError = 13,
        ProtocolWarning = 14
    }
}
