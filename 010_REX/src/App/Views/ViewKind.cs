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
        Schedule = 5
    }
}
