/*
 * Holds one calculator result as public arrays, counts and a layout mode, with no logic of its
 * own. Each property only reads or writes one field, so several names share a single storage slot,
 * and a write through any one name is seen through all the others. The counts are stored apart
 * from the arrays they describe, and nothing here sets one from the other.
 */
namespace ExportModels
{
    /// <summary>
    /// The bar layout the reinforcement calculator returns: bars with hooks per layer, stirrup and
    /// link placements and distribution groups. Plain data read by the handlers and drawers. The
    /// fields carry the names their callers use: the fields' names come from the calculator, the
    /// drawers and the analysis-program handler, the properties' from the BIM-host and
    /// detailing-host handlers; where two names stand for the same value (the two writers fill the
    /// one the calculator reads), the property stands over the field.
    /// </summary>
    internal class ReinforcementObject
    {
        /// <summary>
        /// Reached also as Contours and TopBarSets. Assigning through any of the three names
        /// replaces this one array.
        /// </summary>
        public BarGroups.BarGroup[][][] StirrupZones;
        public PlacementModels.RebarPlacement[] StirrupPlacements;
        /// <summary>
        /// Reached also as OuterContours and BottomBarSets, so these two names always hold the same
        /// zones.
        /// </summary>
        public BarGroups.BarGroup[][][] LinkZones;
        public int TopLayerCount;
        public int BottomLayerCount;
        public HookModels.BarHookData[][] BottomLayerBars;
        public HookModels.BarHookData[][] TopLayerBars;
        /// <summary>
        /// Reached also as SupportLayers.
        /// </summary>
        public HookModels.BarHookData[][] AdditionalBottomBars;
        /// <summary>
        /// Reached also as StirrupCount and TopSetCount. It is not derived from
        /// StirrupPlacements.Length.
        /// </summary>
        public int StirrupPlacementCount;
        /// <summary>
        /// Reached also as SideLayers.
        /// </summary>
        public HookModels.BarHookData[][] AdditionalTopBars;
        /// <summary>
        /// Reached also as SupportBarCounts.
        /// </summary>
        public int[] AdditionalBottomBarCounts;
        /// <summary>
        /// Reached also as LooseBars.
        /// </summary>
        public HookModels.BarHookData[] EndSectionBars;
        public PlacementModels.RebarPlacement[] LinkPlacements;
        /// <summary>
        /// Shared by AdditionalBarCounts and SideBarCounts. Writing side counts through one name
        /// overwrites the additional counts seen through the other.
        /// </summary>
        public int[] AdditionalTopBarCounts;
        public BarGroups.BarGroup[][][] Contours { get { return StirrupZones; } set { StirrupZones = value; } }
        public BarGroups.BarGroup[][][] OuterContours { get { return LinkZones; } set { LinkZones = value; } }
        /// <summary>
        /// Has no alias, unlike OuterContours and Contours, so it is stored separately from both
        /// zone arrays.
        /// </summary>
        public BarGroups.BarGroup[][][] SideContours;
        public PlacementModels.RebarPlacement[] Links { get { return LinkPlacements; } set { LinkPlacements = value; } }
        public int[] SupportBarCounts { get { return AdditionalBottomBarCounts; } set { AdditionalBottomBarCounts = value; } }
        /// <summary>
        /// Reached also as LooseBarCount and ShrinkageBarCount. The two names cannot hold different
        /// values.
        /// </summary>
        public int EndSectionBarCount;
        /// <summary>
        /// Reached also as LinkCount and BottomSetCount.
        /// </summary>
        public int LinkPlacementCount;
        public PlacementModels.RebarPlacement[] Stirrups { get { return StirrupPlacements; } set { StirrupPlacements = value; } }
        public int[] AdditionalBarCounts { get { return AdditionalTopBarCounts; } set { AdditionalTopBarCounts = value; } }
        public HookModels.BarHookData[][] BottomLayers { get { return BottomLayerBars; } set { BottomLayerBars = value; } }
        public HookModels.BarHookData[][] BottomRectBars;
        public int[] ColumnBarCounts;
        public int[] RowBarCounts;
        public HookModels.BarHookData[] SingleBars;
        public int SideFaceBarCount;
        public HookModels.BarHookData[][] TopLayers { get { return TopLayerBars; } set { TopLayerBars = value; } }
        public HookModels.BarHookData[][] TopRectBars;
        public PlacementModels.RebarPlacement[] AdditionalBars;
        public BarGroups.BarGroup[][][] BottomBarSets { get { return LinkZones; } set { LinkZones = value; } }
        public HookModels.BarHookData[][] FirstLayerBars;
        public int[] FirstLayerCounts;
        public int GroupCount;
        public int LinkCount { get { return LinkPlacementCount; } set { LinkPlacementCount = value; } }
        public HookModels.BarHookData[] LooseBars { get { return EndSectionBars; } set { EndSectionBars = value; } }
        public PlacementModels.RebarPlacement[] MainBars;
        public int SecondaryGroupCount;
        public HookModels.BarHookData[][] SecondLayerBars;
        public int[] SecondLayerCounts;
        public int[] SideBarCounts { get { return AdditionalTopBarCounts; } set { AdditionalTopBarCounts = value; } }
        public HookModels.BarHookData[][] SideLayers { get { return AdditionalTopBars; } set { AdditionalTopBars = value; } }
        public HookModels.BarHookData[] StirrupBars;
        public int StirrupCount { get { return StirrupPlacementCount; } set { StirrupPlacementCount = value; } }
        public HookModels.BarHookData[][] SupportLayers { get { return AdditionalBottomBars; } set { AdditionalBottomBars = value; } }
        public BarGroups.BarGroup[][][] TopBarSets { get { return StirrupZones; } set { StirrupZones = value; } }
        public HookModels.BarHookData[] SideFaceBars;
        public int AdditionalBarCount;
        /// <summary>
        /// Reached also as Mode.
        /// </summary>
        public DesignModes.DesignMode StirrupLayoutMode;
        public int BottomBarCount { get { return BottomLayerCount; } set { BottomLayerCount = value; } }
        public int BottomRectBarCount;
        public int BottomSetCount { get { return LinkPlacementCount; } set { LinkPlacementCount = value; } }
        /// <summary>
        /// A plain field with no alias. It is kept apart from the LinkZones groups.
        /// </summary>
        public double[] LinkSpacings;
        public int LooseBarCount { get { return EndSectionBarCount; } set { EndSectionBarCount = value; } }
        public int MainBarCount;
        public DesignModes.DesignMode Mode { get { return StirrupLayoutMode; } set { StirrupLayoutMode = value; } }
        public int ShrinkageBarCount { get { return EndSectionBarCount; } set { EndSectionBarCount = value; } }
        public int SideBarCount { get { return SideFaceBarCount; } set { SideFaceBarCount = value; } }
        public int StirrupBarCount;
        /// <summary>
        /// A plain field with no alias. It is kept apart from the StirrupZones groups.
        /// </summary>
        public double[] StirrupSpacings;
        public int TopBarCount { get { return TopLayerCount; } set { TopLayerCount = value; } }
        public int TopRectBarCount;
        public int TopSetCount { get { return StirrupPlacementCount; } set { StirrupPlacementCount = value; } }
    }
}
