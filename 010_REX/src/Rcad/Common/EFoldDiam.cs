namespace Rcad.Common
{
    /// <summary>
    /// Definuje zda je možno při definici ohýbací tabulky zadat průměr trnu 
    /// </summary>
    public enum EFoldDiam
    {
        /// <summary>
        /// nelze zadat průměr trnu
        /// </summary>
        MM = 0,

        /// <summary>
        /// lze zadat průměr trnu
        /// </summary>
        NxFi = 1,
    }
}
