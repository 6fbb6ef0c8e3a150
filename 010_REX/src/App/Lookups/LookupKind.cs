namespace App.Lookups
{
    /// <summary>
    /// The member names match configuration keys while the values are positions.
    /// </summary>
    enum LookupKind
    {
        Families = 0,
        Familly = 1,
        Units = 2,
        Language = 3,
        // The names below are those the callers use; each has a value of its own.
        Combo = 4,
        Default2 = 5
    }
}
