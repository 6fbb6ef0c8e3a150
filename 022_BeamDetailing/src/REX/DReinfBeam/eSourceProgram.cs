namespace REX.DReinfBeam
{
    /// <summary>
    /// The program the beam data came from. NotSet is zero, so an uninitialised source reads as
    /// not set; the value is saved as an integer with the design data.
    /// </summary>
    public enum eSourceProgram
    {
        NotSet = 0,
        RST = 1,
        RSA = 2,
        SOLRADEX = 3,
        SolradexAB = 4
    }
}
