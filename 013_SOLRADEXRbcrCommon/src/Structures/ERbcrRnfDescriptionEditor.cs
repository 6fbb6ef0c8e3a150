namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Rodzaj opisu zbrojenia głównego tekstowego
    /// </summary>
    public enum ERbcrRnfDescriptionPosition : int
    {
        /// <summary>
        /// Opis poziomy RBCT_TEXT_FRAME_HORIZONTAL
        /// </summary>
        Horizontal = 0,

        /// <summary>
        /// Opis pionowy RBCT_TEXT_FRAME_VERTICAL
        /// </summary>
        Verical,

        /// <summary>
        /// Opis prostopadły
        /// W kontrolkach WPF nie ma odwołania do wartości RBCT_TEXT_PERPENDICULAR, which is BROKEN in AutoCAD (ObjectARX)
        /// </summary>
        Perpendicular,
    }

    /// <summary>
    /// Rodzaj opisu
    /// </summary>
    public enum ERbcrRnfDescriptionType : int
    {
        /// <summary>
        /// Opis dla prętow i sprężyn
        /// </summary>
        Bar = 0,

        /// <summary>
        /// Opis dla siatek
        /// </summary>
        Distribution
    }
}
