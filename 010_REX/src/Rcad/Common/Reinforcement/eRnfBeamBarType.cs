namespace Rcad.Common.Reinforcement
{
    /// <summary>
    /// Tyyp prutu
    /// </summary>
    public enum eRnfBeamBarType
    {
        /// <summary>
        /// Spodní prut
        /// </summary>
        BOTTOM = 1,

        /// <summary>
        /// Horní prut (levý)
        /// </summary>
        TOP_LEFT = 2,

        /// <summary>
        /// Horní prut (prostřední)
        /// </summary>
        TOP_CENTER = 3,

        /// <summary>
        /// Horní prut (pravý)
        /// </summary>
        TOP_RIGHT = 4
    }
}
