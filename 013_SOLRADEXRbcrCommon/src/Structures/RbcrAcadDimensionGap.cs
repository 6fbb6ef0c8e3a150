namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// A break between the points of a dimension chain (RbcrAcadDimensionBlock): the next points
    /// go on a new dimension line further out, or on the same line after a gap.
    /// </summary>
    public enum RbcrAcadDimensionGap
    {
        /// <summary>
        /// The next points are dimensioned on the same line, not joined to the points before.
        /// </summary>
        Space,

        /// <summary>
        /// The next points are dimensioned on a new line, one line further from the object.
        /// </summary>
        NewLine
    }
}
