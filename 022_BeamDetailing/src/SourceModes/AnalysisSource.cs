namespace SourceModes
{
    /// <summary>
    /// The program whose analytical model the beams must carry.
    /// </summary>
    internal enum AnalysisSource
    {
        Rst = 0
    }

    /// <summary>
    /// How the concrete of the beams of one set is compared: by its strength or by its class
    /// (the material itself).
    /// </summary>
    internal enum MaterialCheckMode
    {
        Strength = 0,
        Class = 1
    }
}
