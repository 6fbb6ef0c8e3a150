namespace ShrinkageModels
{
    /// <summary>
    /// The shrinkage (skin) bar settings handed to the reinforcement calculator. The fields carry
    /// the names their callers use: the fields' names come from the calculator, the drawers and the
    /// analysis-program handler, the properties' from the BIM-host and detailing-host handlers;
    /// where two names stand for the same value (the two writers fill the one the calculator
    /// reads), the property stands over the field.
    /// </summary>
    internal struct ShrinkageParams // a value: its callers start it as default(ShrinkageParams) and fill it through ref
    {
        public int EndBarRecord;
        public bool EndSectionOn;
        public int EndSectionBarRecord;
        public bool SingleLayer;
        public bool Enabled { get { return EndSectionOn; } set { EndSectionOn = value; } }
        public int MiddleBarId { get { return EndSectionBarRecord; } set { EndSectionBarRecord = value; } }
        public int NumberingBarId { get { return EndSectionBarRecord; } set { EndSectionBarRecord = value; } }
        public double Spacing { get { return BarSpacing; } set { BarSpacing = value; } }
        public int EndBarId { get { return EndBarRecord; } set { EndBarRecord = value; } }
        public bool IsSingleLayer { get { return SingleLayer; } set { SingleLayer = value; } }
        public double BarSpacing;
        public int StirCntNumber { get { return EndBarRecord; } set { EndBarRecord = value; } }
        public bool UseDimensions { get { return EndSectionOn; } set { EndSectionOn = value; } }
        public bool WriteXDimMultipleSpan { get { return SingleLayer; } set { SingleLayer = value; } }
    }
}
