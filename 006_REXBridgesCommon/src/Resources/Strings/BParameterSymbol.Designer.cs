namespace REX.Bridges.Common.Resources.Strings {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BParameterSymbol {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        internal BParameterSymbol() {
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BParameterSymbol", typeof(BParameterSymbol).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        public static string Azimuth {
            get {
                return ResourceManager.GetString("Azimuth", resourceCulture);
            }
        }

        public static string BackHeight {
            get {
                return ResourceManager.GetString("BackHeight", resourceCulture);
            }
        }

        public static string BackOffset {
            get {
                return ResourceManager.GetString("BackOffset", resourceCulture);
            }
        }

        public static string BackSideOffset {
            get {
                return ResourceManager.GetString("BackSideOffset", resourceCulture);
            }
        }

        public static string BackTopOffset {
            get {
                return ResourceManager.GetString("BackTopOffset", resourceCulture);
            }
        }

        public static string BackWallHeight {
            get {
                return ResourceManager.GetString("BackWallHeight", resourceCulture);
            }
        }

        public static string BackWallLeftSlope {
            get {
                return ResourceManager.GetString("BackWallLeftSlope", resourceCulture);
            }
        }

        public static string BackWallLeftSlopeAngle {
            get {
                return ResourceManager.GetString("BackWallLeftSlopeAngle", resourceCulture);
            }
        }

        public static string BackWallRightSlope {
            get {
                return ResourceManager.GetString("BackWallRightSlope", resourceCulture);
            }
        }

        public static string BackWallRightSlopeAngle {
            get {
                return ResourceManager.GetString("BackWallRightSlopeAngle", resourceCulture);
            }
        }

        public static string BackWallThickness {
            get {
                return ResourceManager.GetString("BackWallThickness", resourceCulture);
            }
        }

        public static string BackWallWidth {
            get {
                return ResourceManager.GetString("BackWallWidth", resourceCulture);
            }
        }

        public static string BearingDepth {
            get {
                return ResourceManager.GetString("BearingDepth", resourceCulture);
            }
        }

        public static string BearingDistance {
            get {
                return ResourceManager.GetString("BearingDistance", resourceCulture);
            }
        }

        public static string BearingDistance1 {
            get {
                return ResourceManager.GetString("BearingDistance1", resourceCulture);
            }
        }

        public static string BearingDistance2 {
            get {
                return ResourceManager.GetString("BearingDistance2", resourceCulture);
            }
        }

        public static string BearingHeight {
            get {
                return ResourceManager.GetString("BearingHeight", resourceCulture);
            }
        }

        public static string BearingOffsetFromSupportCL {
            get {
                return ResourceManager.GetString("BearingOffsetFromSupportCL", resourceCulture);
            }
        }

        public static string BearingPedestalDepth1 {
            get {
                return ResourceManager.GetString("BearingPedestalDepth1", resourceCulture);
            }
        }

        public static string BearingPedestalDepth2 {
            get {
                return ResourceManager.GetString("BearingPedestalDepth2", resourceCulture);
            }
        }

        public static string BearingPedestalHeight1 {
            get {
                return ResourceManager.GetString("BearingPedestalHeight1", resourceCulture);
            }
        }

        public static string BearingPedestalHeight2 {
            get {
                return ResourceManager.GetString("BearingPedestalHeight2", resourceCulture);
            }
        }

        public static string BearingPedestalHeight3 {
            get {
                return ResourceManager.GetString("BearingPedestalHeight3", resourceCulture);
            }
        }

        public static string BearingPedestalHeight4 {
            get {
                return ResourceManager.GetString("BearingPedestalHeight4", resourceCulture);
            }
        }

        public static string BearingPedestalWidth {
            get {
                return ResourceManager.GetString("BearingPedestalWidth", resourceCulture);
            }
        }

        public static string BearingPedestalWidth1 {
            get {
                return ResourceManager.GetString("BearingPedestalWidth1", resourceCulture);
            }
        }

        public static string BearingPedestalWidth2 {
            get {
                return ResourceManager.GetString("BearingPedestalWidth2", resourceCulture);
            }
        }

        public static string BearingsOffsetFromSupportStation {
            get {
                return ResourceManager.GetString("BearingsOffsetFromSupportStation", resourceCulture);
            }
        }

        public static string BearingWallHeight {
            get {
                return ResourceManager.GetString("BearingWallHeight", resourceCulture);
            }
        }

        public static string BearingWidth {
            get {
                return ResourceManager.GetString("BearingWidth", resourceCulture);
            }
        }

        public static string BentDepth1 {
            get {
                return ResourceManager.GetString("BentDepth1", resourceCulture);
            }
        }

        public static string BentDistance {
            get {
                return ResourceManager.GetString("BentDistance", resourceCulture);
            }
        }

        public static string BottomAngle {
            get {
                return ResourceManager.GetString("BottomAngle", resourceCulture);
            }
        }

        public static string BottomCenterHeight {
            get {
                return ResourceManager.GetString("BottomCenterHeight", resourceCulture);
            }
        }

        public static string BottomHeight {
            get {
                return ResourceManager.GetString("BottomHeight", resourceCulture);
            }
        }

        public static string BottomWidth {
            get {
                return ResourceManager.GetString("BottomWidth", resourceCulture);
            }
        }

        public static string CapHeight {
            get {
                return ResourceManager.GetString("CapHeight", resourceCulture);
            }
        }

        public static string CenterWidth {
            get {
                return ResourceManager.GetString("CenterWidth", resourceCulture);
            }
        }

        public static string DeckOffset {
            get {
                return ResourceManager.GetString("DeckOffset", resourceCulture);
            }
        }

        public static string Depth {
            get {
                return ResourceManager.GetString("Depth", resourceCulture);
            }
        }

        public static string ElementDistanceOnBackSupport {
            get {
                return ResourceManager.GetString("ElementDistanceOnBackSupport", resourceCulture);
            }
        }

        public static string ElementDistanceOnFrontSupport {
            get {
                return ResourceManager.GetString("ElementDistanceOnFrontSupport", resourceCulture);
            }
        }

        public static string ElementDistanceOnSpan {
            get {
                return ResourceManager.GetString("ElementDistanceOnSpan", resourceCulture);
            }
        }

        public static string ElementDistanceOnSupport {
            get {
                return ResourceManager.GetString("ElementDistanceOnSupport", resourceCulture);
            }
        }

        public static string EndOffset {
            get {
                return ResourceManager.GetString("EndOffset", resourceCulture);
            }
        }

        public static string FrontHeight {
            get {
                return ResourceManager.GetString("FrontHeight", resourceCulture);
            }
        }

        public static string FrontOffset {
            get {
                return ResourceManager.GetString("FrontOffset", resourceCulture);
            }
        }

        public static string FrontSideOffset {
            get {
                return ResourceManager.GetString("FrontSideOffset", resourceCulture);
            }
        }

        public static string FrontTopOffset {
            get {
                return ResourceManager.GetString("FrontTopOffset", resourceCulture);
            }
        }

        public static string GirderBackEndOffset {
            get {
                return ResourceManager.GetString("GirderBackEndOffset", resourceCulture);
            }
        }

        public static string GirderBottomHeight {
            get {
                return ResourceManager.GetString("GirderBottomHeight", resourceCulture);
            }
        }

        public static string GirderBottomSlopeHeight {
            get {
                return ResourceManager.GetString("GirderBottomSlopeHeight", resourceCulture);
            }
        }

        public static string GirderBottomWidth {
            get {
                return ResourceManager.GetString("GirderBottomWidth", resourceCulture);
            }
        }

        public static string GirderCenterWidth {
            get {
                return ResourceManager.GetString("GirderCenterWidth", resourceCulture);
            }
        }

        public static string GirderEndOffset {
            get {
                return ResourceManager.GetString("GirderEndOffset", resourceCulture);
            }
        }

        public static string GirderFrontEndOffset {
            get {
                return ResourceManager.GetString("GirderFrontEndOffset", resourceCulture);
            }
        }

        public static string GirderHeight {
            get {
                return ResourceManager.GetString("GirderHeight", resourceCulture);
            }
        }

        public static string GirderTopHeight {
            get {
                return ResourceManager.GetString("GirderTopHeight", resourceCulture);
            }
        }

        public static string GirderTopSlopeHeight {
            get {
                return ResourceManager.GetString("GirderTopSlopeHeight", resourceCulture);
            }
        }

        public static string GirderTopWidth {
            get {
                return ResourceManager.GetString("GirderTopWidth", resourceCulture);
            }
        }

        public static string GroundLevel {
            get {
                return ResourceManager.GetString("GroundLevel", resourceCulture);
            }
        }

        public static string GroundLevelOffset {
            get {
                return ResourceManager.GetString("GroundLevelOffset", resourceCulture);
            }
        }

        public static string HaunchAngle {
            get {
                return ResourceManager.GetString("HaunchAngle", resourceCulture);
            }
        }

        public static string HaunchHeightWithAngle {
            get {
                return ResourceManager.GetString("HaunchHeightWithAngle", resourceCulture);
            }
        }

        public static string HaunchMinHeight {
            get {
                return ResourceManager.GetString("HaunchMinHeight", resourceCulture);
            }
        }

        public static string HaunchWidth {
            get {
                return ResourceManager.GetString("HaunchWidth", resourceCulture);
            }
        }

        public static string Height {
            get {
                return ResourceManager.GetString("Height", resourceCulture);
            }
        }

        public static string HorizontalOffset {
            get {
                return ResourceManager.GetString("HorizontalOffset", resourceCulture);
            }
        }

        public static string LeftAlignmentOffset {
            get {
                return ResourceManager.GetString("LeftAlignmentOffset", resourceCulture);
            }
        }

        public static string LeftAngle {
            get {
                return ResourceManager.GetString("LeftAngle", resourceCulture);
            }
        }

        public static string LeftmostBearingOffset {
            get {
                return ResourceManager.GetString("LeftmostBearingOffset", resourceCulture);
            }
        }

        public static string LeftmostBearingOffset1 {
            get {
                return ResourceManager.GetString("LeftmostBearingOffset1", resourceCulture);
            }
        }

        public static string LeftmostBearingOffset2 {
            get {
                return ResourceManager.GetString("LeftmostBearingOffset2", resourceCulture);
            }
        }

        public static string LeftmostElementOffsetOnBackSupport {
            get {
                return ResourceManager.GetString("LeftmostElementOffsetOnBackSupport", resourceCulture);
            }
        }

        public static string LeftmostElementOffsetOnFrontSupport {
            get {
                return ResourceManager.GetString("LeftmostElementOffsetOnFrontSupport", resourceCulture);
            }
        }

        public static string LeftmostGirderOffset {
            get {
                return ResourceManager.GetString("LeftmostGirderOffset", resourceCulture);
            }
        }

        public static string LeftSlope {
            get {
                return ResourceManager.GetString("LeftSlope", resourceCulture);
            }
        }

        public static string LeftSlopeAngleSymbol {
            get {
                return ResourceManager.GetString("LeftSlopeAngleSymbol", resourceCulture);
            }
        }

        public static string LeftWidth {
            get {
                return ResourceManager.GetString("LeftWidth", resourceCulture);
            }
        }

        public static string MinBearingPedestalHeight {
            get {
                return ResourceManager.GetString("MinBearingPedestalHeight", resourceCulture);
            }
        }

        public static string NBearings {
            get {
                return ResourceManager.GetString("NBearings", resourceCulture);
            }
        }

        public static string NBearings1 {
            get {
                return ResourceManager.GetString("NBearings1", resourceCulture);
            }
        }

        public static string NBearings2 {
            get {
                return ResourceManager.GetString("NBearings2", resourceCulture);
            }
        }

        public static string NGirders {
            get {
                return ResourceManager.GetString("NGirders", resourceCulture);
            }
        }

        public static string OffsetFromSupportStation {
            get {
                return ResourceManager.GetString("OffsetFromSupportStation", resourceCulture);
            }
        }

        public static string OnSupportElement_OffsetFromSupportStation {
            get {
                return ResourceManager.GetString("OnSupportElement_OffsetFromSupportStation", resourceCulture);
            }
        }

        public static string OnSupportElementSetElementDistance {
            get {
                return ResourceManager.GetString("OnSupportElementSetElementDistance", resourceCulture);
            }
        }

        public static string OnSupportElementSetLeftmostElementOffset {
            get {
                return ResourceManager.GetString("OnSupportElementSetLeftmostElementOffset", resourceCulture);
            }
        }

        public static string OnSupportElementSetRightmostElementOffset {
            get {
                return ResourceManager.GetString("OnSupportElementSetRightmostElementOffset", resourceCulture);
            }
        }

        public static string OnSupportElementSideOffset {
            get {
                return ResourceManager.GetString("OnSupportElementSideOffset", resourceCulture);
            }
        }

        public static string PierCapThickness {
            get {
                return ResourceManager.GetString("PierCapThickness", resourceCulture);
            }
        }

        public static string PierDepth {
            get {
                return ResourceManager.GetString("PierDepth", resourceCulture);
            }
        }

        public static string PierFoundationHeight {
            get {
                return ResourceManager.GetString("PierFoundationHeight", resourceCulture);
            }
        }

        public static string RightAlignmentOffset {
            get {
                return ResourceManager.GetString("RightAlignmentOffset", resourceCulture);
            }
        }

        public static string RightAngle {
            get {
                return ResourceManager.GetString("RightAngle", resourceCulture);
            }
        }

        public static string RightmostBearingOffset {
            get {
                return ResourceManager.GetString("RightmostBearingOffset", resourceCulture);
            }
        }

        public static string RightmostBearingOffset1 {
            get {
                return ResourceManager.GetString("RightmostBearingOffset1", resourceCulture);
            }
        }

        public static string RightmostBearingOffset2 {
            get {
                return ResourceManager.GetString("RightmostBearingOffset2", resourceCulture);
            }
        }

        public static string RightmostElementOffsetOnBackSupport {
            get {
                return ResourceManager.GetString("RightmostElementOffsetOnBackSupport", resourceCulture);
            }
        }

        public static string RightmostElementOffsetOnFrontSupport {
            get {
                return ResourceManager.GetString("RightmostElementOffsetOnFrontSupport", resourceCulture);
            }
        }

        public static string RightmostGirderOffset {
            get {
                return ResourceManager.GetString("RightmostGirderOffset", resourceCulture);
            }
        }

        public static string RightSlope {
            get {
                return ResourceManager.GetString("RightSlope", resourceCulture);
            }
        }

        public static string RightSlopeAngleSymbol {
            get {
                return ResourceManager.GetString("RightSlopeAngleSymbol", resourceCulture);
            }
        }

        public static string RightWidth {
            get {
                return ResourceManager.GetString("RightWidth", resourceCulture);
            }
        }

        public static string SkewAngle {
            get {
                return ResourceManager.GetString("SkewAngle", resourceCulture);
            }
        }

        public static string Slope {
            get {
                return ResourceManager.GetString("Slope", resourceCulture);
            }
        }

        public static string SpannedElementBackAzimuth {
            get {
                return ResourceManager.GetString("SpannedElementBackAzimuth", resourceCulture);
            }
        }

        public static string SpannedElementBackEndOffset {
            get {
                return ResourceManager.GetString("SpannedElementBackEndOffset", resourceCulture);
            }
        }

        public static string SpannedElementBackOffsetFromSupportStation {
            get {
                return ResourceManager.GetString("SpannedElementBackOffsetFromSupportStation", resourceCulture);
            }
        }

        public static string SpannedElementBackSideOffset {
            get {
                return ResourceManager.GetString("SpannedElementBackSideOffset", resourceCulture);
            }
        }

        public static string SpannedElementBackSkewAngle {
            get {
                return ResourceManager.GetString("SpannedElementBackSkewAngle", resourceCulture);
            }
        }

        public static string SpannedElementBackStation {
            get {
                return ResourceManager.GetString("SpannedElementBackStation", resourceCulture);
            }
        }

        public static string SpannedElementFrontAzimuth {
            get {
                return ResourceManager.GetString("SpannedElementFrontAzimuth", resourceCulture);
            }
        }

        public static string SpannedElementFrontEndOffset {
            get {
                return ResourceManager.GetString("SpannedElementFrontEndOffset", resourceCulture);
            }
        }

        public static string SpannedElementFrontOffsetFromSupportStation {
            get {
                return ResourceManager.GetString("SpannedElementFrontOffsetFromSupportStation", resourceCulture);
            }
        }

        public static string SpannedElementFrontSideOffset {
            get {
                return ResourceManager.GetString("SpannedElementFrontSideOffset", resourceCulture);
            }
        }

        public static string SpannedElementFrontSkewAngle {
            get {
                return ResourceManager.GetString("SpannedElementFrontSkewAngle", resourceCulture);
            }
        }

        public static string SpannedElementFrontStation {
            get {
                return ResourceManager.GetString("SpannedElementFrontStation", resourceCulture);
            }
        }

        public static string Station {
            get {
                return ResourceManager.GetString("Station", resourceCulture);
            }
        }

        public static string TopAngle {
            get {
                return ResourceManager.GetString("TopAngle", resourceCulture);
            }
        }

        public static string TopCenterHeight {
            get {
                return ResourceManager.GetString("TopCenterHeight", resourceCulture);
            }
        }

        public static string TopHeight {
            get {
                return ResourceManager.GetString("TopHeight", resourceCulture);
            }
        }

        public static string TopWidth {
            get {
                return ResourceManager.GetString("TopWidth", resourceCulture);
            }
        }

        public static string VerticalOffset {
            get {
                return ResourceManager.GetString("VerticalOffset", resourceCulture);
            }
        }

        public static string WallHeight {
            get {
                return ResourceManager.GetString("WallHeight", resourceCulture);
            }
        }

        public static string Width {
            get {
                return ResourceManager.GetString("Width", resourceCulture);
            }
        }

        public static string WingWallLeftAngle {
            get {
                return ResourceManager.GetString("WingWallLeftAngle", resourceCulture);
            }
        }

        public static string WingWallRightAngle {
            get {
                return ResourceManager.GetString("WingWallRightAngle", resourceCulture);
            }
        }
    }
}
