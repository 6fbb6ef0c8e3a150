namespace BarLists
{
    /// <summary>
    /// The bar records (bar norm results) the calculator and the export build their bar lists from.
    /// The calculator, the drawers and the analysis-program handler use the fields; the BIM-host
    /// and detailing-host handlers use the properties over them, under their own names.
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
