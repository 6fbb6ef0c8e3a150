namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Polecenia rysowalne w programie AutoCAD
    /// </summary>
    public enum ERbcrAcadObject
    {
        /// <summary>
        /// Nic
        /// </summary>
        Nothing = 0,

        /// <summary>
        /// Members without explicit values continue from Nothing = 0, so Line is 1.
        /// </summary>
        Line,

        Polyline,

        Circle,

        Hatch,

        Text,

        DimAligned
    }
}
