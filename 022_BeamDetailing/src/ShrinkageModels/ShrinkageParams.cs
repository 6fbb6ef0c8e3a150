namespace ShrinkageModels
{
    /// <summary>
    /// The shrinkage (skin) bar settings handed to the reinforcement calculator. The fields carry
    /// the names their callers use: the short generated names come from the calculator, the drawers
    /// and the analysis-program handler, the readable ones from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value they are still separate fields.
    /// </summary>
    internal struct ShrinkageParams // a value: its callers start it as default(ShrinkageParams) and fill it through ref
    {
        public int AF1qHs1K3;
        public bool iMPAwmTou;
        public int xJZV3yy27;
        public bool WhM8KlHE1;
        public bool Enabled;
        public int MiddleBarId;
        public int NumberingBarId;
        public double Spacing;
        public int EndBarId;
        public bool IsSingleLayer;
        public double oyfi0f9Ml;
        public int StirCntNumber;
        public bool UseDimensions;
        public bool WriteXDimMultipleSpan;
    }
}
