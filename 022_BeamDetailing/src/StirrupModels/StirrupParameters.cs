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
        public int xJZV3yy27;
        public DesignModes.DesignMode iMPAwmTou;
        public double AF1qHs1K3;
        public double[][] ZoneLengths { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public double[][] ZoneSpacings { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public double[][] tUPIyd25v;
        public bool[] IsCustomLayout { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public double[] Lengths { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public double[] Offsets { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public double[][] Positions { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public double[][] U2ANcLx51;
        public double[] oyfi0f9Ml;
        public double vz;
        public double xqS5aOyWg;
        public double[][] Counts { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public double[] NHFBIr390;
        public int BarIndex { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int BarTypeId { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public double CoverAdjust { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public double EndDepth { get { return x0hHpooSn; } set { x0hHpooSn = value; } }
        public double MidDepth { get { return vz; } set { vz = value; } }
        public bool[] rTk3LnWeu;
        public double StartDepth { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public double sVxyBULnK;
        public double x0hHpooSn;
        public DesignModes.DesignMode Arrangement { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public bool[] IsCustom { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public DesignModes.DesignMode LayoutKind { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public double Spacing { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public double WhM8KlHE1;
        public double Cover { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public DesignModes.DesignMode Layout { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public DesignModes.DesignMode Mode { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
    }
}
