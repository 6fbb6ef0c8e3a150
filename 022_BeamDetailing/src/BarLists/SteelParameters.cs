namespace BarLists
{
    /// <summary>
    /// The bar records (bar norm results) the calculator and the export build their bar lists from.
    /// The fields carry the names their callers use: the short generated names come from the
    /// calculator, the drawers and the analysis-program handler, the readable ones from the BIM-
    /// host and detailing-host handlers; where two names stand for the same value they are still
    /// separate fields.
    /// </summary>
    internal struct SteelParameters // a value: its callers start it as default(SteelParameters) and fill it through ref
    {
        public BarNorms.BarNormResult[] xJZV3yy27;
        public BarNorms.BarNormResult[] Records;
        public BarNorms.BarNormResult[] Bars;
        public BarNorms.BarNormResult[] m_ArrayDistinctiveBarType;
        public int iMPAwmTou;
        public int m_DistinctiveBarTypeCnt;
        public int RecordCount;
    }
}
