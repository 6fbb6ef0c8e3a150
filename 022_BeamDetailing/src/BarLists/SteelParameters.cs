namespace BarLists
{
    /// <summary>
    /// The bar records (bar norm results) the calculator and the export build their bar lists from.
    /// The fields carry the names their callers use: the short generated names come from the
    /// calculator, the drawers and the analysis-program handler, the readable ones from the BIM-
    /// host and detailing-host handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct SteelParameters // a value: its callers start it as default(SteelParameters) and fill it through ref
    {
        public BarNorms.BarNormResult[] BarRecords;
        public BarNorms.BarNormResult[] Records { get { return BarRecords; } set { BarRecords = value; } }
        public BarNorms.BarNormResult[] Bars { get { return BarRecords; } set { BarRecords = value; } }
        public BarNorms.BarNormResult[] m_ArrayDistinctiveBarType { get { return BarRecords; } set { BarRecords = value; } }
        public int BarRecordCount;
        public int m_DistinctiveBarTypeCnt { get { return BarRecordCount; } set { BarRecordCount = value; } }
        public int RecordCount { get { return BarRecordCount; } set { BarRecordCount = value; } }
    }
}
