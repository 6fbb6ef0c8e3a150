/*
 * Holds the longitudinal bar layout as plain public fields, with properties that read and write
 * those same fields under other names. No property keeps state of its own, so a value written
 * through any name is what every other name over that field returns. Copying this struct copies
 * its counts, indexes and flag. The arrays are not duplicated: the copies share them, so changing
 * an element through one copy shows in the other.
 */
namespace BarModels
{
    /// <summary>
    /// The longitudinal bar settings handed to the reinforcement calculator: bar records, counts
    /// and offsets per span and layer. The calculator, the drawers and the analysis-program handler
    /// use the fields; the BIM-host and detailing-host handlers use the properties over them, under
    /// their own names. The bar indexes point into SteelParameters.BarRecords.
    /// </summary>
    internal struct BarParameters // a value: its callers start it as default(BarParameters) and fill it through ref
    {
        /// <summary>
        /// Indexes into SteelParameters.BarRecords. BarCntArrayBasic and BottomBarIds read and
        /// write this same array.
        /// </summary>
        public int[] BottomBarIndexes;
        /// <summary>
        /// Also reached as StirCntind and ZoneBarIds, so the stirrup and zone names share the
        /// additional top bar indexes.
        /// </summary>
        public int[] AdditionalTopBarIndexes;
        public int[] TopBarIndexes;
        /// <summary>
        /// Read and written as XBegind and ZoneStartOffsets too.
        /// </summary>
        public double[] AdditionalTopBarStartOffsets;
        /// <summary>
        /// Shared with StirCnt and AuxBarIds.
        /// </summary>
        public int[] AdditionalBottomBarIndexes;
        /// <summary>
        /// Shared with XBeg and AuxStartOffsets.
        /// </summary>
        public double[] AdditionalBottomBarStartOffsets;
        public double[] AdditionalTopBarEndOffsets;
        public double[] AdditionalBottomBarEndOffsets;
        public double[] BottomBarStartOffsets;
        /// <summary>
        /// A single index, not an array. LinkBarId and NumberingBarId both write it, so setting
        /// either replaces the value the other returns.
        /// </summary>
        public int SideBarIndex;
        public double[] TopBarEndOffsets;
        /// <summary>
        /// Also StirDistind and ZoneBarCounts.
        /// </summary>
        public int[] AdditionalTopBarCounts;
        public double[] BottomBarEndOffsets;
        public double[] BottomEndOffsets { get { return BottomBarEndOffsets; } set { BottomBarEndOffsets = value; } }
        public double[] BottomStartOffsets { get { return BottomBarStartOffsets; } set { BottomBarStartOffsets = value; } }
        /// <summary>
        /// One flag under four names: SplitBySpan, UseGeometryParameters and IsPerSpan all set this
        /// field. Turning one of them on turns all of them on.
        /// </summary>
        public bool BarsPerSpan;
        public double[] TopEndOffsets { get { return TopBarEndOffsets; } set { TopBarEndOffsets = value; } }
        public double[] TopStartOffsets { get { return TopBarStartOffsets; } set { TopBarStartOffsets = value; } }
        public double[] TopBarStartOffsets;
        public double[] XBegind { get { return AdditionalTopBarStartOffsets; } set { AdditionalTopBarStartOffsets = value; } }
        public double[] XEndind { get { return AdditionalTopBarEndOffsets; } set { AdditionalTopBarEndOffsets = value; } }
        public int[] BottomBarIds { get { return BottomBarIndexes; } set { BottomBarIndexes = value; } }
        /// <summary>
        /// Also StirDist and AuxBarCounts.
        /// </summary>
        public int[] AdditionalBottomBarCounts;
        public bool SplitBySpan { get { return BarsPerSpan; } set { BarsPerSpan = value; } }
        public int[] StirCntind { get { return AdditionalTopBarIndexes; } set { AdditionalTopBarIndexes = value; } }
        public int[] TopBarIds { get { return TopBarIndexes; } set { TopBarIndexes = value; } }
        public double[] XBeg { get { return AdditionalBottomBarStartOffsets; } set { AdditionalBottomBarStartOffsets = value; } }
        public double[] XEnd { get { return AdditionalBottomBarEndOffsets; } set { AdditionalBottomBarEndOffsets = value; } }
        /// <summary>
        /// Written through BarCntRectTop and LayerIndex as well. For example, setting LayerIndex to
        /// 2 makes TopBarCount and BarCntRectTop read 2.
        /// </summary>
        public int TopBarCount;
        public int[] BarCntArrayBasic { get { return BottomBarIndexes; } set { BottomBarIndexes = value; } }
        public int[] BarCntArrayRectTop { get { return TopBarIndexes; } set { TopBarIndexes = value; } }
        public int BarCntRectTop { get { return TopBarCount; } set { TopBarCount = value; } }
        /// <summary>
        /// Written through BarCntBasic and LayerOrder as well, so these three names always hold one
        /// value.
        /// </summary>
        public int BottomBarCount;
        public int[] StirCnt { get { return AdditionalBottomBarIndexes; } set { AdditionalBottomBarIndexes = value; } }
        public int[] StirDistind { get { return AdditionalTopBarCounts; } set { AdditionalTopBarCounts = value; } }
        public double[] XBegBasic { get { return BottomBarStartOffsets; } set { BottomBarStartOffsets = value; } }
        public double[] XBegRectTop { get { return TopBarStartOffsets; } set { TopBarStartOffsets = value; } }
        public double[] XEndBasic { get { return BottomBarEndOffsets; } set { BottomBarEndOffsets = value; } }
        public double[] XEndRectTop { get { return TopBarEndOffsets; } set { TopBarEndOffsets = value; } }
        public int BarCntBasic { get { return BottomBarCount; } set { BottomBarCount = value; } }
        public int[] StirDist { get { return AdditionalBottomBarCounts; } set { AdditionalBottomBarCounts = value; } }
        public bool UseGeometryParameters { get { return BarsPerSpan; } set { BarsPerSpan = value; } }
        public int[] AuxBarCounts { get { return AdditionalBottomBarCounts; } set { AdditionalBottomBarCounts = value; } }
        public int[] AuxBarIds { get { return AdditionalBottomBarIndexes; } set { AdditionalBottomBarIndexes = value; } }
        public double[] AuxEndOffsets { get { return AdditionalBottomBarEndOffsets; } set { AdditionalBottomBarEndOffsets = value; } }
        public double[] AuxStartOffsets { get { return AdditionalBottomBarStartOffsets; } set { AdditionalBottomBarStartOffsets = value; } }
        /// <summary>
        /// Reads and writes TopBarCount; it has no storage of its own.
        /// </summary>
        public int LayerIndex { get { return TopBarCount; } set { TopBarCount = value; } }
        /// <summary>
        /// Reads and writes BottomBarCount, the same field as BarCntBasic.
        /// </summary>
        public int LayerOrder { get { return BottomBarCount; } set { BottomBarCount = value; } }
        public int LinkBarId { get { return SideBarIndex; } set { SideBarIndex = value; } }
        public int[] ZoneBarCounts { get { return AdditionalTopBarCounts; } set { AdditionalTopBarCounts = value; } }
        public int[] ZoneBarIds { get { return AdditionalTopBarIndexes; } set { AdditionalTopBarIndexes = value; } }
        public double[] ZoneEndOffsets { get { return AdditionalTopBarEndOffsets; } set { AdditionalTopBarEndOffsets = value; } }
        public double[] ZoneStartOffsets { get { return AdditionalTopBarStartOffsets; } set { AdditionalTopBarStartOffsets = value; } }
        public bool IsPerSpan { get { return BarsPerSpan; } set { BarsPerSpan = value; } }
        /// <summary>
        /// The same field as LinkBarId: both name SideBarIndex.
        /// </summary>
        public int NumberingBarId { get { return SideBarIndex; } set { SideBarIndex = value; } }
    }
}
