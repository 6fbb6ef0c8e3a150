namespace Rcad.Common.Reinforcement
{
	/// <summary>
	/// Kód
	/// </summary>
    public enum ERnfTable
    {
        /// <summary>
        /// Kód
        /// </summary>
        BAR_ELEMENT = 31,

        /// <summary>
        /// Kód
        /// </summary>
        BAR = 26,

        /// <summary>
        /// Kód
        /// </summary>
        COLUMN = 33,

        /// <summary>
        /// Kód
        /// </summary>
        BEAM = 34,

        /// <summary>
        /// Kód
        /// </summary>
        STEEL = 32
    }
}
