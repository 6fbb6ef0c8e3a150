namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Typ widoku rozk³adu
    /// </summary>
    public enum ERbcrDistributionView : int
    {
        I_VIEW_X = 0,
        I_VIEW_Y,
        /// <summary>
        /// Value 2 is not defined; free view is explicitly 3.
        /// </summary>
        I_VIEW_FREE = 3
    }
}
