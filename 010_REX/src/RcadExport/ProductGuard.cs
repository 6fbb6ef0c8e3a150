namespace RcadExport
{
    /// <summary>
    /// Stand-in for the licence check of the drawing export (its source is not in the project). No
    /// licence source is present, so it always refuses and the export draws nothing.
    /// </summary>
    internal static class ProductGuard
    {
        internal static bool IsAllowed(REX.Common.REXExtension extension)
        {
            return false;
        }
    }
}
