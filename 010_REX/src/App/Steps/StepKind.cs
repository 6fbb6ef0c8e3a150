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
        // The names below are those the callers use. The stirrup page stores its layout as
        // LayoutType 1 to 4 and the builder reads it back as a StepKind, so the names of those two
        // stand on the four values above; the others have a value of their own.
        Backward = 5,
        Basic = 6,
        CONTOUR = 7,
        Calculation = Finish,  // the stirrup page's third layout (index 2); stored as LayoutType 1 to 4
        Circular = 9,
        Closed = 10,
        ClosedStirrup = 11,
        Crossed = 12,
        DIAMOND = 13,
        Design = 14,
        Double = 15,
        DoubleClosed = Middle, // the column builder's double ties (with Review)
        Forward = 17,
        Hoop = 18,
        Input = Start,         // the stirrup page's first layout (index 0), the default LayoutType 1
        Lapped = Finish,       // the column builder's open tie
        OPEN_CONTOUR = 21,
        Open = 22,
        Pin = 23,
        Rectangular = Start,   // the 3D drawer's stirrup for the first layout, the closed tie around the section
        Results = Middle,      // the stirrup page's second layout (index 1)
        Round = 26,
        Single = Start,        // the column builder's closed tie, for the default LayoutType 1
        Sorted = 28,
        Special = 29,
        Spiral = 30,
        Standard = 31,
        Stirrup = 32,
        Tie = 33
    }
}
