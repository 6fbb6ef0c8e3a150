/*
 * Holds attribute name strings, all prefixed RBCT_ATT_, as compile-time constants. Drawing code
 * can refer to attributes by member name instead of repeating the literal text.
 */
using System.Linq.Expressions;

namespace RebarDrawing
{
    /// <summary>
    /// Only const members, so nothing here holds state. Keep every value distinct, because two
    /// members sharing a string could not be told apart by name.
    /// </summary>
    internal static class AttributeNames2
    {
        internal const string StyleAttribute = "RBCT_ATT_STYLE";

        internal const string DescTextAttribute = "RBCT_ATT_DESC_TEXT";

        internal const string PointAttribute = "RBCT_ATT_POINT";

        internal const string TabletPositionAttribute = "RBCT_ATT_TABLETPOSITION";

        internal const string DescPolarCoordAttribute = "RBCT_ATT_DESCPOLARCOORD";

        internal const string SingleCoteAttribute = "RBCT_ATT_SINGLE_COTE";

        internal const string CoteIgnoreMoveAttribute = "RBCT_ATT_COTE_IGNORE_MOVE";

        internal const string SectionMarkTextAttribute = "RBCT_ATT_SECTION_MARK_TEXT";

        internal const string SectionMarkAttribute = "RBCT_ATT_SECTION_MARK";

        internal const string PointerAttribute = "RBCT_ATT_POINTER";

        internal const string SectionDescAttribute = "RBCT_ATT_SECTION_DESC";

        internal const string TabletPointAttribute = "RBCT_ATT_TABLETPOINT";

        internal const string TabletPointSecondAttribute = "RBCT_ATT_TABLETPOINT_SECOND";
    }
}
