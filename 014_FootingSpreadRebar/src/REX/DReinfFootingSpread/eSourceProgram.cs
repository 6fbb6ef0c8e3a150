namespace REX.DReinfFootingSpread
{
    /// <summary>
    /// Program the footing data came from. NULL is zero, so an uninitialised source reads as not set.
    /// </summary>
    public enum eSourceProgram
    {
        NULL = 0,
        RST = 1,
        RSA = 2,
        SOLRADEX = 3
    }
}
