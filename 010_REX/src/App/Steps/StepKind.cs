namespace App.Steps
{
    /// <summary>
    /// The numbering starts at one, so a default-initialised field holds no named step.
    /// </summary>
    enum StepKind
    {
        Start = 1,
        Middle = 2,
        Review = 3,
        Finish = 4,
        // The names below are those the callers use; each has a value of its own.
        Backward = 5,
        Basic = 6,
        CONTOUR = 7,
        Calculation = 8,
        Circular = 9,
        Closed = 10,
        ClosedStirrup = 11,
        Crossed = 12,
        DIAMOND = 13,
        Design = 14,
        Double = 15,
        DoubleClosed = 16,
        Forward = 17,
        Hoop = 18,
        Input = 19,
        Lapped = 20,
        OPEN_CONTOUR = 21,
        Open = 22,
        Pin = 23,
        Rectangular = 24,
        Results = 25,
        Round = 26,
        Single = 27,
        Sorted = 28,
        Special = 29,
        Spiral = 30,
        Standard = 31,
        Stirrup = 32,
        Tie = 33
    }
}
