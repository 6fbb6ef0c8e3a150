/*
 * Section shape codes, where NULL is zero.
 */
namespace REX.Common.Geometry
{
    public enum REXSectionType
    {
        NULL,
        /// <summary>
        /// Numbering restarts at 2, so 1 is left unnamed and the rest count up to C4_SECTION at 14.
        /// </summary>
        RECTANGLE = 2,
        L_SECTION,
        T_SECTION,
        I_SECTION,
        TRAPEZIUM,
        CIRCLE,
        C_SECTION,
        TT_SECTION,
        OTHER,
        Z_SECTION,
        NP_SECTION,
        C2_SECTION,
        C4_SECTION,
    }
}
