namespace FootingReinforcement
{
    /// <summary>
    /// Bend shape of a bar.
    /// </summary>
    internal enum ShapeKind
    {
        Straight,
        Single,
        Hooked,
        DoubleHooked,
        Bent,
        Radial
    }

    /// <summary>
    /// Footing shape as the calculation knows it (Rectangle and Rectangular are the same shape).
    /// </summary>
    internal enum FootingKind
    {
        Rectangle = 0,
        Rectangular = 0,
        Trapezoid = 1,
        Tapered = 1,
        Stepped = 2
    }

    /// <summary>
    /// Column shape as the calculation knows it (equal values are the same shape).
    /// </summary>
    internal enum ColumnKind
    {
        None = 0,
        Rectangle = 1,
        Rectangular = 1,
        Circle = 2,
        Round = 2,
        Other = 3
    }

    /// <summary>
    /// Direction of a hook or bend: up/down for bars, inward/outward for stirrups.
    /// </summary>
    internal enum BarDirection
    {
        eUp = 0,
        eDown = 1,
        inward = 2,
        outward = 3
    }
}
