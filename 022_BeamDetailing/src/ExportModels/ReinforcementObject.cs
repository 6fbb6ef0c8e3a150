namespace ExportModels
{
    /// <summary>
    /// The bar layout the reinforcement calculator returns: bars with hooks per layer, stirrup and
    /// link placements and distribution groups. Plain data read by the handlers and drawers. The
    /// fields carry the names their callers use: the short generated names come from the
    /// calculator, the drawers and the analysis-program handler, the readable ones from the BIM-
    /// host and detailing-host handlers; where two names stand for the same value they are still
    /// separate fields.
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
        public BarGroups.BarGroup[][][] Contours;
        public BarGroups.BarGroup[][][] OuterContours;
        public BarGroups.BarGroup[][][] SideContours;
        public PlacementModels.RebarPlacement[] Links;
        public int[] SupportBarCounts;
        public int aSWrUhpUh;
        public int bqnklV84m;
        public PlacementModels.RebarPlacement[] Stirrups;
        public int[] AdditionalBarCounts;
        public HookModels.BarHookData[][] BottomLayers;
        public HookModels.BarHookData[][] BottomRectBars;
        public int[] ColumnBarCounts;
        public int[] RowBarCounts;
        public HookModels.BarHookData[] SingleBars;
        public int sVxyBULnK;
        public HookModels.BarHookData[][] TopLayers;
        public HookModels.BarHookData[][] TopRectBars;
        public PlacementModels.RebarPlacement[] AdditionalBars;
        public /*?*/BarGroups.BarGroup[][][] BottomBarSets;
        public HookModels.BarHookData[][] FirstLayerBars;
        public int[] FirstLayerCounts;
        public int GroupCount;
        public int LinkCount;
        public HookModels.BarHookData[] LooseBars;
        public PlacementModels.RebarPlacement[] MainBars;
        public int SecondaryGroupCount;
        public HookModels.BarHookData[][] SecondLayerBars;
        public int[] SecondLayerCounts;
        public int[] SideBarCounts;
        public HookModels.BarHookData[][] SideLayers;
        public HookModels.BarHookData[] StirrupBars;
        public int StirrupCount;
        public HookModels.BarHookData[][] SupportLayers;
        public /*?*/BarGroups.BarGroup[][][] TopBarSets;
        public HookModels.BarHookData[] x0hHpooSn;
        public int AdditionalBarCount;
        public DesignModes.DesignMode AF1qHs1K3;
        public int BottomBarCount;
        public int BottomRectBarCount;
        public int BottomSetCount;
        public double[] LinkSpacings;
        public int LooseBarCount;
        public int MainBarCount;
        public DesignModes.DesignMode Mode;
        public int ShrinkageBarCount;
        public int SideBarCount;
        public int StirrupBarCount;
        public double[] StirrupSpacings;
        public int TopBarCount;
        public int TopRectBarCount;
        public int TopSetCount;
    }
}
