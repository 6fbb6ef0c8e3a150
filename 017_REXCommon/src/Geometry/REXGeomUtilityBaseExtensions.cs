namespace REX.Common.Geometry
{
    /// <summary>
    /// The REXGeomUtilityBase tests in the call form value.Method(...): each forwards to the static
    /// routine of the same name.
    /// </summary>
    public static class REXGeomUtilityBaseExtensions
    {
        public static bool IsEqual(this double val1, double val2) { return REXGeomUtilityBase.IsEqual(val1, val2); }
        public static bool IsZero(this double val) { return REXGeomUtilityBase.IsZero(val); }
        public static bool CheckTheSamePoint(this double[] pt1, double[] pt2) { return REXGeomUtilityBase.CheckTheSamePoint(pt1, pt2); }
    }
}
