namespace DesignModes
{
    /// <summary>
    /// The layout mode of the longitudinal bars and stirrups, saved as an integer with the design
    /// data. Four values are valid (the design data resets any other value to Default); the other
    /// names are the ones the pages, the calculator and the drawers use for the same values.
    /// </summary>
    internal enum DesignMode
    {
        Default0 = 0,
        Default1 = 1,
        Default2 = 2,
        Default3 = 3,

        Default = Default0,
        Standard = Default1,
        Alternative = Default3,
        Open = Default1,
        Closed = Default3,
        Single = Default3,
        Offset = Default2,

        ClosedStirrup = Default0,
        ClosedStirrupGroups = Default1,
        PinStirrup = Default3
    }
}
