namespace GeometryModels
{
    /// <summary>
    /// The beam geometry handed to the reinforcement calculator and the drawers: spans, supports,
    /// section outline and flags. Plain data filled by the host handlers. The fields carry the
    /// names their callers use: the short generated names come from the calculator, the drawers and
    /// the analysis-program handler, the readable ones from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct GeometryParams // a value: its callers start it as default(GeometryParams) and fill it through ref
    {
        public int sVxyBULnK;
        public double[] iMPAwmTou;
        public double[] ajs;
        public double[] x0hHpooSn;
        public int[] xqS5aOyWg;
        public int SpanCount { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public bool[] aSWrUhpUh;
        public int rTk3LnWeu;
        public REX.DReinfBeam.eBeamSection AF1qHs1K3;
        public int bObOudlt4;
        public double WhM8KlHE1;
        public double[] SupportWidths { get { return ajs; } set { ajs = value; } }
        public double oyfi0f9Ml;
        public REX.DReinfBeam.eBeamSupport[] SupportTypes { get { return QsCcUMqw8; } set { QsCcUMqw8 = value; } }
        public double[] LevelElevations { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public double Width { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public bool D7E1l1TmC;
        public double LeftFlange { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public double RightFlange { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public REX.DReinfBeam.eBeamSection Section { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public double[] SupportPositions { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public double tUPIyd25v;
        public double U2ANcLx51;
        public object bqnklV84m;
        public int[] EdgeIndexes { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public double Height { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public int LevelCount { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public double NHFBIr390;
        public int StartIndex;
        public bool xJZV3yy27;
        public double[] Outline { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public double[] OutlineContour;
        public double[] Points { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public REX.DReinfBeam.eBeamSupport[] QsCcUMqw8;
        public bool[] SpanFlags { get { return aSWrUhpUh; } set { aSWrUhpUh = value; } }
        public REX.DReinfBeam.TypeSupportConnect[] SupportConnections { get { return (REX.DReinfBeam.TypeSupportConnect[])bqnklV84m; } set { bqnklV84m = value; } }
        public int BottomIndex { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public double[] Contour { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public int[] CornerIndices { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public int FirstEdge { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public double FlangeHeight { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public bool FormworkOnly { get { return D7E1l1TmC; } set { D7E1l1TmC = value; } }
        public bool IsClosed { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public bool IsFormwork { get { return D7E1l1TmC; } set { D7E1l1TmC = value; } }
        public bool IsShifted;
        public bool Orientation { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int SecondEdge { get { return bObOudlt4; } set { bObOudlt4 = value; } }
        public double[] SectionHeights;
        public double[] SectionWidths;
        public double[] SpanLengths;
        public object SupportFlags { get { return bqnklV84m; } set { bqnklV84m = value; } }
        public int TopIndex { get { return bObOudlt4; } set { bObOudlt4 = value; } }
    }
}
