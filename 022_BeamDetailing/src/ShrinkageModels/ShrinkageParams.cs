namespace ShrinkageModels
{
    /// <summary>
    /// The shrinkage (skin) bar settings handed to the reinforcement calculator. The fields carry
    /// the names their callers use: the short generated names come from the calculator, the drawers
    /// and the analysis-program handler, the readable ones from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct ShrinkageParams // a value: its callers start it as default(ShrinkageParams) and fill it through ref
    {
        public int AF1qHs1K3;
        public bool iMPAwmTou;
        public int xJZV3yy27;
        public bool WhM8KlHE1;
        public bool Enabled { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public int MiddleBarId { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int NumberingBarId { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public double Spacing { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public int EndBarId { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public bool IsSingleLayer { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public double oyfi0f9Ml;
        public int StirCntNumber { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public bool UseDimensions { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public bool WriteXDimMultipleSpan { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
    }
}
