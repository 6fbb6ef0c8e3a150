namespace ExportModels
{
    /// <summary>
    /// The bar layout the reinforcement calculator returns: bars with hooks per layer, stirrup and
    /// link placements and distribution groups. Plain data read by the handlers and drawers. The
    /// fields carry the names their callers use: the short generated names come from the
    /// calculator, the drawers and the analysis-program handler, the readable ones from the BIM-
    /// host and detailing-host handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal class ReinforcementObject
    {
        public BarGroups.BarGroup[][][] WhM8KlHE1;
        public PlacementModels.RebarPlacement[] xJZV3yy27;
        public BarGroups.BarGroup[][][] P3DD2xq4W;
        public int tUPIyd25v;
        public int oyfi0f9Ml;
        public HookModels.BarHookData[][] NHFBIr390;
        public HookModels.BarHookData[][] U2ANcLx51;
        public HookModels.BarHookData[][] bObOudlt4;
        public int iMPAwmTou;
        public HookModels.BarHookData[][] xqS5aOyWg;
        public int[] rTk3LnWeu;
        public HookModels.BarHookData[] D7E1l1TmC;
        public PlacementModels.RebarPlacement[] QsCcUMqw8;
        public int[] ln;
        public BarGroups.BarGroup[][][] Contours { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public BarGroups.BarGroup[][][] OuterContours { get { return P3DD2xq4W; } set { P3DD2xq4W = value; } }
        public BarGroups.BarGroup[][][] SideContours;
        public PlacementModels.RebarPlacement[] Links { get { return QsCcUMqw8; } set { QsCcUMqw8 = value; } }
        public int[] SupportBarCounts { get { return rTk3LnWeu; } set { rTk3LnWeu = value; } }
        public int aSWrUhpUh;
        public int bqnklV84m;
        public PlacementModels.RebarPlacement[] Stirrups { get { return xJZV3yy27; } set { xJZV3yy27 = value; } }
        public int[] AdditionalBarCounts { get { return ln; } set { ln = value; } }
        public HookModels.BarHookData[][] BottomLayers { get { return NHFBIr390; } set { NHFBIr390 = value; } }
        public HookModels.BarHookData[][] BottomRectBars;
        public int[] ColumnBarCounts;
        public int[] RowBarCounts;
        public HookModels.BarHookData[] SingleBars;
        public int sVxyBULnK;
        public HookModels.BarHookData[][] TopLayers { get { return U2ANcLx51; } set { U2ANcLx51 = value; } }
        public HookModels.BarHookData[][] TopRectBars;
        public PlacementModels.RebarPlacement[] AdditionalBars;
        public BarGroups.BarGroup[][][] BottomBarSets { get { return P3DD2xq4W; } set { P3DD2xq4W = value; } }
        public HookModels.BarHookData[][] FirstLayerBars;
        public int[] FirstLayerCounts;
        public int GroupCount;
        public int LinkCount { get { return bqnklV84m; } set { bqnklV84m = value; } }
        public HookModels.BarHookData[] LooseBars { get { return D7E1l1TmC; } set { D7E1l1TmC = value; } }
        public PlacementModels.RebarPlacement[] MainBars;
        public int SecondaryGroupCount;
        public HookModels.BarHookData[][] SecondLayerBars;
        public int[] SecondLayerCounts;
        public int[] SideBarCounts { get { return ln; } set { ln = value; } }
        public HookModels.BarHookData[][] SideLayers { get { return xqS5aOyWg; } set { xqS5aOyWg = value; } }
        public HookModels.BarHookData[] StirrupBars;
        public int StirrupCount { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
        public HookModels.BarHookData[][] SupportLayers { get { return bObOudlt4; } set { bObOudlt4 = value; } }
        public BarGroups.BarGroup[][][] TopBarSets { get { return WhM8KlHE1; } set { WhM8KlHE1 = value; } }
        public HookModels.BarHookData[] x0hHpooSn;
        public int AdditionalBarCount;
        public DesignModes.DesignMode AF1qHs1K3;
        public int BottomBarCount { get { return oyfi0f9Ml; } set { oyfi0f9Ml = value; } }
        public int BottomRectBarCount;
        public int BottomSetCount { get { return bqnklV84m; } set { bqnklV84m = value; } }
        public double[] LinkSpacings;
        public int LooseBarCount { get { return aSWrUhpUh; } set { aSWrUhpUh = value; } }
        public int MainBarCount;
        public DesignModes.DesignMode Mode { get { return AF1qHs1K3; } set { AF1qHs1K3 = value; } }
        public int ShrinkageBarCount { get { return aSWrUhpUh; } set { aSWrUhpUh = value; } }
        public int SideBarCount { get { return sVxyBULnK; } set { sVxyBULnK = value; } }
        public int StirrupBarCount;
        public double[] StirrupSpacings;
        public int TopBarCount { get { return tUPIyd25v; } set { tUPIyd25v = value; } }
        public int TopRectBarCount;
        public int TopSetCount { get { return iMPAwmTou; } set { iMPAwmTou = value; } }
    }
}
