namespace BarKinds
{
    /// <summary>
    /// The kind of a stirrup distribution in a span, saved as an integer with the design results:
    /// one zone (0), three zones (1), two zones (2) or a custom list of terms (3). The zone page
    /// maps its stored numbers 0, 1, 2 and 3 to these values, and the handlers count one, three,
    /// two or the parsed terms of zones for them. The other names are the ones the pages and the
    /// automation use for the same values; the design results read one zone as OneSided (only the
    /// first zone's getters give values), three as TwoSided (the third zone's pitch and area) and
    /// two as Anchored (the last zone ends at the end offset).
    /// </summary>
    internal enum BarKind
    {
        xdQAH0pTv = 0,
        SkZqs7Jkb = 1,
        LYKVC0rCp = 2,
        UoYhPEtV5 = 3,

        None = xdQAH0pTv,
        One = xdQAH0pTv,
        Single = xdQAH0pTv,
        Uniform = xdQAH0pTv,
        Plain = xdQAH0pTv,
        OneSided = xdQAH0pTv,
        Three = SkZqs7Jkb,
        Triple = SkZqs7Jkb,
        ThreeZones = SkZqs7Jkb,
        TwoSided = SkZqs7Jkb,
        Free = SkZqs7Jkb,
        Two = LYKVC0rCp,
        Double = LYKVC0rCp,
        TwoZones = LYKVC0rCp,
        Anchored = LYKVC0rCp,
        SpacingAndLength = LYKVC0rCp,
        Custom = UoYhPEtV5,
        Pattern = UoYhPEtV5,
        ShapeOffset = UoYhPEtV5,
        FreeSymmetric = UoYhPEtV5
    }
}
