namespace REX.DReinfBeam
{
    /// <summary>
    /// Cross-section shape of the beam.
    /// </summary>
    public enum eBeamSection
    {
        Null = 0,
        Rectangular = 1,
        Tshape = 2,
        LshapeLeft = 3,
        LshapeRight = 4
    }
}
