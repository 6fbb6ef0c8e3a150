namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Wci AutoCADa
    /// </summary>
    public enum ERbcrAcadLine
    {
        /// <summary>
        /// Wcianie cige
        /// </summary>
        CONTINUOUS = 0,

        /// <summary>
        /// Wcianie przerywane 1
        /// </summary>
        ACAD_ISO10W100 = 1,

        /// <summary>
        /// Wcianie przerywane 2
        /// </summary>
        ACAD_ISO03W100 = 2,

        /// <summary>
        /// Wcianie przyporzdkowane do warstwy - z opisu warstwy
        /// </summary>
        ByLayer = 3
    }
}
