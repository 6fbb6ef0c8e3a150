namespace BarModels
{
    /// <summary>
    /// The longitudinal bar settings handed to the reinforcement calculator: bar records, counts
    /// and offsets per span and layer. The fields carry the names their callers use: the short
    /// generated names come from the calculator, the drawers and the analysis-program handler, the
    /// readable ones from the BIM-host and detailing-host handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct BarParameters // a value: its callers start it as default(BarParameters) and fill it through ref
    {
        public int[] AF1qHs1K3;
        public int[] aix;
        public int[] WhM8KlHE1;
        public double[] rTk3LnWeu;
        public int[] x0hHpooSn;
        public double[] xqS5aOyWg;
        public double[] bqnklV84m;
        public double[] bObOudlt4;
        public double[] oyfi0f9Ml;
        public int D7E1l1TmC;
        public double[] U2ANcLx51;
        public int[] aSWrUhpUh;
        public double[] NHFBIr390;
        public double[] BottomEndOffsets { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public double[] BottomStartOffsets { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public bool sVxyBULnK;
        public double[] TopEndOffsets { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public double[] TopStartOffsets { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public double[] tUPIyd25v;
        public double[] XBegind { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public double[] XEndind { get { return bqnklV84m; } set { bqnklV84m = value; } }
        public int[] BottomBarIds { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public int[] QsCcUMqw8;
        public bool SplitBySpan { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public int[] StirCntind { get { return aix; } set { aix = value; } }
        public int[] TopBarIds { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public double[] XBeg { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public double[] XEnd { get { return bObOudlt4; } set { bObOudlt4 = value; } }
        public int xJZV3yy27;
        public int[] BarCntArrayBasic { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public int[] BarCntArrayRectTop { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public int BarCntRectTop { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int iMPAwmTou;
        public int[] StirCnt { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public int[] StirDistind { get { return aSWrUhpUh; } set { aSWrUhpUh = value; } }
        public double[] XBegBasic { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public double[] XBegRectTop { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public double[] XEndBasic { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public double[] XEndRectTop { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public int BarCntBasic { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public int[] StirDist { get { return QsCcUMqw8; } set { QsCcUMqw8 = value; } }
        public bool UseGeometryParameters { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public int[] AuxBarCounts { get { return QsCcUMqw8; } set { QsCcUMqw8 = value; } }
        public int[] AuxBarIds { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public double[] AuxEndOffsets { get { return bObOudlt4; } set { bObOudlt4 = value; } }
        public double[] AuxStartOffsets { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public int LayerIndex { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int LayerOrder { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public int LinkBarId { get { return D7E1l1TmC; } set { D7E1l1TmC = value; } }
        public int[] ZoneBarCounts { get { return aSWrUhpUh; } set { aSWrUhpUh = value; } }
        public int[] ZoneBarIds { get { return aix; } set { aix = value; } }
        public double[] ZoneEndOffsets { get { return bqnklV84m; } set { bqnklV84m = value; } }
        public double[] ZoneStartOffsets { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public bool IsPerSpan { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public int NumberingBarId { get { return D7E1l1TmC; } set { D7E1l1TmC = value; } }
    }
}
