namespace StirrupModels
{
    /// <summary>
    /// The stirrup settings handed to the reinforcement calculator: layout mode, cover, zones and
    /// spacings per span. The fields carry the names their callers use: the short generated names
    /// come from the calculator, the drawers and the analysis-program handler, the readable ones
    /// from the BIM-host and detailing-host handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct StirrupParameters // a value: its callers start it as default(StirrupParameters) and fill it through ref
    {
        public int StirrupBarRecord;
        public DesignModes.DesignMode StirrupLayoutMode;
        public double AF1qHs1K3;
        public double[][] ZoneLengths { get { return SpanZonePositions; } set { SpanZonePositions = value; } }
        public double[][] ZoneSpacings { get { return SpanZoneSpacings; } set { SpanZoneSpacings = value; } }
        public double[][] SpanZonePositions;
        public bool[] IsCustomLayout { get { return SpanIsCustom; } set { SpanIsCustom = value; } }
        public double[] Lengths { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public double[] Offsets { get { return SpanOffsets; } set { SpanOffsets = value; } }
        public double[][] Positions { get { return SpanZonePositions; } set { SpanZonePositions = value; } }
        public double[][] SpanZoneSpacings;
        public double[] SpanOffsets;
        public double vz;
        public double xqS5aOyWg;
        public double[][] Counts { get { return SpanZoneSpacings; } set { SpanZoneSpacings = value; } }
        public double[] NHFBIr390;
        public int BarIndex { get { return StirrupBarRecord; } set { StirrupBarRecord = value; } }
        public int BarTypeId { get { return StirrupBarRecord; } set { StirrupBarRecord = value; } }
        public double CoverAdjust { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public double EndDepth { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public double MidDepth { get { return vz; } set { vz = value; } }
        public bool[] SpanIsCustom;
        public double StartDepth { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public double sVxyBULnK;
        public double x0hHpooSn;
        public DesignModes.DesignMode Arrangement { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public bool[] IsCustom { get { return SpanIsCustom; } set { SpanIsCustom = value; } }
        public DesignModes.DesignMode LayoutKind { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public double Spacing { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public double LinkSpacing;
        public double Cover { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public DesignModes.DesignMode Layout { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public DesignModes.DesignMode Mode { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
    }
}
