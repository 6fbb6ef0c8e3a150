namespace GeometryModels
{
    /// <summary>
    /// The beam geometry handed to the reinforcement calculator and the drawers: spans, supports,
    /// section outline and flags. Plain data filled by the host handlers. The fields carry the
    /// names their callers use: the short generated names come from the calculator, the drawers and
    /// the analysis-program handler, the readable ones from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value they are still separate fields.
    /// </summary>
    internal struct GeometryParams // a value: its callers start it as default(GeometryParams) and fill it through ref
    {
        public int sVxyBULnK;
        public double[] iMPAwmTou;
        public double[] ajs;
        public double[] x0hHpooSn;
        public int[] xqS5aOyWg;
        public int SpanCount;
        public bool[] aSWrUhpUh;
        public int rTk3LnWeu;
        public REX.DReinfBeam.eBeamSection AF1qHs1K3;
        public int bObOudlt4;
        public double WhM8KlHE1;
        public double[] SupportWidths;
        public double oyfi0f9Ml;
        public REX.DReinfBeam.eBeamSupport[] SupportTypes;
        public double[] LevelElevations;
        public double Width;
        public bool D7E1l1TmC;
        public double LeftFlange;
        public double RightFlange;
        public REX.DReinfBeam.eBeamSection Section;
        public double[] SupportPositions;
        public double tUPIyd25v;
        public double U2ANcLx51;
        public object bqnklV84m;
        public int[] EdgeIndexes;
        public double Height;
        public int LevelCount;
        public double NHFBIr390;
        public int StartIndex;
        public bool xJZV3yy27;
        public double[] Outline;
        public double[] OutlineContour;
        public double[] Points;
        public REX.DReinfBeam.eBeamSupport[] QsCcUMqw8;
        public bool[] SpanFlags;
        public REX.DReinfBeam.TypeSupportConnect[] SupportConnections;
        public int BottomIndex;
        public double[] Contour;
        public int[] CornerIndices;
        public int FirstEdge;
        public double FlangeHeight;
        public bool FormworkOnly;
        public bool IsClosed;
        public bool IsFormwork;
        public bool IsShifted;
        public bool Orientation;
        public int SecondEdge;
        public double[] SectionHeights;
        public double[] SectionWidths;
        public double[] SpanLengths;
        public object SupportFlags;
        public int TopIndex;
    }
}
