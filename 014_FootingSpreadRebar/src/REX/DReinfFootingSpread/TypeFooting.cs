namespace REX.DReinfFootingSpread
{
    /// <summary>
    /// Shape of the spread footing. NULL is zero, so an unset footing reads as no shape.
    /// </summary>
    public enum TypeFooting
    {
        NULL = 0,
        RECTANGLE = 1,
        TRAPEZOID = 2,
        T_SECTION = 3
    }
}
