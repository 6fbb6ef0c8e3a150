namespace StirrupModels
{
    /// <summary>
    /// The stirrup settings handed to the reinforcement calculator: layout mode, cover, zones and
    /// spacings per span. The fields carry the names their callers use: the short generated names
    /// come from the calculator, the drawers and the analysis-program handler, the readable ones
    /// from the BIM-host and detailing-host handlers; where two names stand for the same value they
    /// are still separate fields.
    /// </summary>
    internal struct StirrupParameters // a value: its callers start it as default(StirrupParameters) and fill it through ref
    {
        public int xJZV3yy27;
        public DesignModes.DesignMode iMPAwmTou;
        public double AF1qHs1K3;
        public double[][] ZoneLengths;
        public double[][] ZoneSpacings;
        public double[][] tUPIyd25v;
        public bool[] IsCustomLayout;
        public double[] Lengths;
        public double[] Offsets;
        public double[][] Positions;
        public double[][] U2ANcLx51;
        public double[] oyfi0f9Ml;
        public double vz;
        public double xqS5aOyWg;
        public double[][] Counts;
        public double[] NHFBIr390;
        public int BarIndex;
        public int BarTypeId;
        public double CoverAdjust;
        public double EndDepth;
        public double MidDepth;
        public bool[] rTk3LnWeu;
        public double StartDepth;
        public double sVxyBULnK;
        public double x0hHpooSn;
        public DesignModes.DesignMode Arrangement;
        public bool[] IsCustom;
        public DesignModes.DesignMode LayoutKind;
        public double Spacing;
        public double WhM8KlHE1;
        public double Cover;
        public DesignModes.DesignMode Layout;
        public DesignModes.DesignMode Mode;
    }
}
