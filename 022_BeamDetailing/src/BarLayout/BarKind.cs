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
        One = 0,
        Three = 1,
        Two = 2,
        Custom = 3,

        None = One,
        Single = One,
        Uniform = One,
        Plain = One,
        OneSided = One,
        Triple = Three,
        ThreeZones = Three,
        TwoSided = Three,
        Free = Three,
        Double = Two,
        TwoZones = Two,
        Anchored = Two,
        SpacingAndLength = Two,
        Pattern = Custom,
        ShapeOffset = Custom,
        FreeSymmetric = Custom
    }
}
