namespace Rcad.Common.Acad
{
    /// <summary>
    /// typ legendy výkresu
    /// </summary>
    public enum EDescObj
    {
        /// <summary>
        /// legenda žebírek
        /// </summary>
        BAR,

        /// <summary>
        /// legenda kruhových prutů
        /// </summary>
        ROUNDBAR,

        /// <summary>
        /// legenda bodové výztuže
        /// </summary>
        POINTDISTRIBUTION,

        /// <summary>
        /// legenda výztuže ve směru pohledu
        /// </summary>
        VIEWDISTRIBUTION,

        /// <summary>
        /// legenda vertikální výztuže
        /// </summary>
        VERTICALDISTRIBUTION,

        /// <summary>
        /// legenda komplexního profilu
        /// </summary>
        STEELSECTION,
    }
}
