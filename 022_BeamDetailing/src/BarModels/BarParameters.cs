namespace BarModels
{
    /// <summary>
    /// The longitudinal bar settings handed to the reinforcement calculator: bar records, counts
    /// and offsets per span and layer. The fields carry the names their callers use: the short
    /// generated names come from the calculator, the drawers and the analysis-program handler, the
    /// readable ones from the BIM-host and detailing-host handlers; where two names stand for the
    /// same value they are still separate fields.
    /// </summary>
    internal class BarParameters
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
        public double[] BottomEndOffsets;
        public double[] BottomStartOffsets;
        public bool sVxyBULnK;
        public double[] TopEndOffsets;
        public double[] TopStartOffsets;
        public double[] tUPIyd25v;
        public double[] XBegind;
        public double[] XEndind;
        public int[] BottomBarIds;
        public int[] QsCcUMqw8;
        public bool SplitBySpan;
        public int[] StirCntind;
        public int[] TopBarIds;
        public double[] XBeg;
        public double[] XEnd;
        public int xJZV3yy27;
        public int[] BarCntArrayBasic;
        public int[] BarCntArrayRectTop;
        public int BarCntRectTop;
        public int iMPAwmTou;
        public int[] StirCnt;
        public int[] StirDistind;
        public double[] XBegBasic;
        public double[] XBegRectTop;
        public double[] XEndBasic;
        public double[] XEndRectTop;
        public int BarCntBasic;
        public int[] StirDist;
        public bool UseGeometryParameters;
        public int[] AuxBarCounts;
        public int[] AuxBarIds;
        public double[] AuxEndOffsets;
        public double[] AuxStartOffsets;
        public int LayerIndex;
        public int LayerOrder;
        public int LinkBarId;
        public int[] ZoneBarCounts;
        public int[] ZoneBarIds;
        public double[] ZoneEndOffsets;
        public double[] ZoneStartOffsets;
        public bool IsPerSpan;
        public int NumberingBarId;
    }
}
