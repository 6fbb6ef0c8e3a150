namespace StirrupModels
{
    /// <summary>
    /// The stirrup settings handed to the reinforcement calculator: layout mode, cover, zones and
    /// spacings per span. The calculator, the drawers and the analysis-program handler use the
    /// fields, the BIM-host and detailing-host handlers the properties; where two names stand for
    /// the same value (the two writers fill the one the calculator reads), the property is over the
    /// field. vz and xqS5aOyWg (the design results' MidDepth and CoverAdjust) are read by the
    /// calculator both as a distance from a support face and as a stirrup spacing.
    /// </summary>
    internal struct StirrupParameters // a value: its callers start it as default(StirrupParameters) and fill it through ref
    {
        public int StirrupBarRecord;
        public DesignModes.DesignMode StirrupLayoutMode;
        public double ConcreteCover;
        public double[][] ZoneLengths { get { return SpanZonePositions; } set { SpanZonePositions = value; } }
        public double[][] ZoneSpacings { get { return SpanZoneSpacings; } set { SpanZoneSpacings = value; } }
        public double[][] SpanZonePositions;
        public bool[] IsCustomLayout { get { return SpanIsCustom; } set { SpanIsCustom = value; } }
        public double[] Lengths { get { return SpanEndOffsets; } set { SpanEndOffsets = value; } }
        public double[] Offsets { get { return SpanOffsets; } set { SpanOffsets = value; } }
        public double[][] Positions { get { return SpanZonePositions; } set { SpanZonePositions = value; } }
        public double[][] SpanZoneSpacings;
        public double[] SpanOffsets;
        public double vz;
        public double xqS5aOyWg;
        public double[][] Counts { get { return SpanZoneSpacings; } set { SpanZoneSpacings = value; } }
        public double[] SpanEndOffsets;
        public int BarIndex { get { return StirrupBarRecord; } set { StirrupBarRecord = value; } }
        public int BarTypeId { get { return StirrupBarRecord; } set { StirrupBarRecord = value; } }
        public double CoverAdjust { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public double EndDepth { get { return EndDistance; } set { EndDistance = value; } }
        public double MidDepth { get { return vz; } set { vz = value; } }
        public bool[] SpanIsCustom;
        public double StartDepth { get { return StartDistance; } set { StartDistance = value; } }
        public double StartDistance;
        public double EndDistance;
        public DesignModes.DesignMode Arrangement { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public bool[] IsCustom { get { return SpanIsCustom; } set { SpanIsCustom = value; } }
        public DesignModes.DesignMode LayoutKind { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public double Spacing { get { return ConcreteCover; } set { ConcreteCover = value; } }
        public double LinkSpacing;
        public double Cover { get { return ConcreteCover; } set { ConcreteCover = value; } }
        public DesignModes.DesignMode Layout { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public DesignModes.DesignMode Mode { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
    }
}
