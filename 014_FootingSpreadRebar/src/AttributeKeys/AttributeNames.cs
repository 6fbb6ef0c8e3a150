/*
 * Holds attribute key strings as compile-time constants so other code can refer to them by
 * identifier instead of repeating the literal; every value begins with the same RBCT_ATT_ prefix.
 */
namespace AttributeKeys
{
    internal static class AttributeNames
    {
        internal const string AttStyle = "RBCT_ATT_STYLE";
        internal const string AttDescText = "RBCT_ATT_DESC_TEXT";
        internal const string AttPoint = "RBCT_ATT_POINT";
        internal const string AttTabletPosition = "RBCT_ATT_TABLETPOSITION";
        internal const string AttDescPolarCoord = "RBCT_ATT_DESCPOLARCOORD";
        internal const string AttSingleCote = "RBCT_ATT_SINGLE_COTE";
        internal const string AttCoteIgnoreMove = "RBCT_ATT_COTE_IGNORE_MOVE";

        internal const string AttSectionMarkText = "RBCT_ATT_SECTION_MARK_TEXT";
        internal const string AttSectionMark = "RBCT_ATT_SECTION_MARK";

        internal const string AttPointer = "RBCT_ATT_POINTER";

        internal const string AttSectionDesc = "RBCT_ATT_SECTION_DESC";


        /// <summary>
        /// TABLETPOINT is a separate key from TABLETPOSITION above, and the _SECOND variant adds
        /// one more.
        /// </summary>
        internal const string AttTabletPoint = "RBCT_ATT_TABLETPOINT";
        internal const string AttTabletPointSecond = "RBCT_ATT_TABLETPOINT_SECOND";
    }
}
