namespace SourceModes
{
    /// <summary>
    /// Where a beam source reads its beams from: the elements of the BIM host document.
    /// </summary>
    internal enum RebarSourceMode
    {
        Host = 0
    }
}
