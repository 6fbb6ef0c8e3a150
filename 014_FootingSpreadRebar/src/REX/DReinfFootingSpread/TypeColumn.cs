namespace REX.DReinfFootingSpread
{
    /// <summary>
    /// Shape of the column or pedestal on the footing. OTHER is any section that is neither
    /// circular nor rectangular.
    /// </summary>
    public enum TypeColumn
    {
        NULL = 0,
        RECTANGLE = 1,
        CIRCLE = 2,
        OTHER = 3
    }
}
