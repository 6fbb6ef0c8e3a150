namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed and parameterized string resources.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Bridge {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Bridge() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.Bridge", typeof(Bridge).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string BElementSide_Back {
            get {
                return ResourceManager.GetString("BElementSide_Back", resourceCulture);
            }
        }
        
        public static string BElementSide_Center {
            get {
                return ResourceManager.GetString("BElementSide_Center", resourceCulture);
            }
        }
        
        public static string BElementSide_Front {
            get {
                return ResourceManager.GetString("BElementSide_Front", resourceCulture);
            }
        }
        
        public static string BElementSide_Left {
            get {
                return ResourceManager.GetString("BElementSide_Left", resourceCulture);
            }
        }
        
        public static string BElementSide_Right {
            get {
                return ResourceManager.GetString("BElementSide_Right", resourceCulture);
            }
        }

        public static string BelementTypeName_In {
            get {
                return ResourceManager.GetString("BelementTypeName_In", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_InvalidStationAngle {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_InvalidStationAngle", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_InvalidStationAzimuth {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_InvalidStationAzimuth", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_MaxLenghtExceeded {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_MaxLenghtExceeded", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_NonNegativeValue {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_NonNegativeValue", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_PositiveValue {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_PositiveValue", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_SkewAngleMinMax {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_SkewAngleMinMax", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationError_StationOutsideRoadBounds {
            get {
                return ResourceManager.GetString("BParameter_ValidationError_StationOutsideRoadBounds", resourceCulture);
            }
        }
        
        public static string BParameter_ValidationTXT_SHOULDBEGREATERTHAN {
            get {
                return ResourceManager.GetString("BParameter_ValidationTXT_SHOULDBEGREATERTHAN", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_BearingDimensions {
            get {
                return ResourceManager.GetString("BParameterGroupName_BearingDimensions", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_BearingPedestalDimensions {
            get {
                return ResourceManager.GetString("BParameterGroupName_BearingPedestalDimensions", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_BearingSet {
            get {
                return ResourceManager.GetString("BParameterGroupName_BearingSet", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_BearingSetLeft {
            get {
                return ResourceManager.GetString("BParameterGroupName_BearingSetLeft", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_BearingSetRight {
            get {
                return ResourceManager.GetString("BParameterGroupName_BearingSetRight", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_Civil3D {
            get {
                return ResourceManager.GetString("BParameterGroupName_Civil3D", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_Dimensions {
            get {
                return ResourceManager.GetString("BParameterGroupName_Dimensions", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_General {
            get {
                return ResourceManager.GetString("BParameterGroupName_General", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_GirderDimensions {
            get {
                return ResourceManager.GetString("BParameterGroupName_GirderDimensions", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_GirderSet {
            get {
                return ResourceManager.GetString("BParameterGroupName_GirderSet", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_Haunch {
            get {
                return ResourceManager.GetString("BParameterGroupName_Haunch", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_Other {
            get {
                return ResourceManager.GetString("BParameterGroupName_Other", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_SpannedElementSet {
            get {
                return ResourceManager.GetString("BParameterGroupName_SpannedElementSet", resourceCulture);
            }
        }
        
        public static string BParameterGroupName_WingWalls {
            get {
                return ResourceManager.GetString("BParameterGroupName_WingWalls", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallDepth {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallDepth", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallHeight {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallLeftSlope {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallLeftSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallLeftSlopeAngle {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallLeftSlopeAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallRightSlope {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallRightSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BackWallRightSlopeAngle {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BackWallRightSlopeAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BearingWallHeight {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BearingWallHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BentDepth1 {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BentDepth1", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_BentDistance {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_BentDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_DeckOffset {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_DeckOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_LeftSlope {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_LeftSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_RightSlope {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_RightSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_WingWallLeft_Angle {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_WingWallLeft_Angle", resourceCulture);
            }
        }
        
        public static string BParameterName_Abutment_WingWallRight_Angle {
            get {
                return ResourceManager.GetString("BParameterName_Abutment_WingWallRight_Angle", resourceCulture);
            }
        }
        
        public static string BParameterName_BackGirderDistance {
            get {
                return ResourceManager.GetString("BParameterName_BackGirderDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_BackGirderEndOffset {
            get {
                return ResourceManager.GetString("BParameterName_BackGirderEndOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BackHaunchDistance {
            get {
                return ResourceManager.GetString("BParameterName_BackHaunchDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_BackLeftGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_BackLeftGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BackLeftHaunchOffset {
            get {
                return ResourceManager.GetString("BParameterName_BackLeftHaunchOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BackRightGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_BackRightGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BackRightHaunchOffset {
            get {
                return ResourceManager.GetString("BParameterName_BackRightHaunchOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BarrierEndOffset {
            get {
                return ResourceManager.GetString("BParameterName_BarrierEndOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_BearingDistance {
            get {
                return ResourceManager.GetString("BParameterName_BearingDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_BearingOffsetFromSupportCL {
            get {
                return ResourceManager.GetString("BParameterName_BearingOffsetFromSupportCL", resourceCulture);
            }
        }
        
        public static string BParameterName_BearingPedestalDistance {
            get {
                return ResourceManager.GetString("BParameterName_BearingPedestalDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingDepth {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingDepth", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingDistance {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingDistance1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingDistance1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingDistance2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingDistance2", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingHeight {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingPedestalDepth1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingPedestalDepth1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingPedestalDepth2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingPedestalDepth2", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingPedestalWidth {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingPedestalWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingPedestalWidth1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingPedestalWidth1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingPedestalWidth2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingPedestalWidth2", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_BearingWidth {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_BearingWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_LeftmostBearingOffset {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_LeftmostBearingOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_LeftmostBearingOffset1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_LeftmostBearingOffset1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_LeftmostBearingOffset2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_LeftmostBearingOffset2", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_MinBearingPedestalHeight {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_MinBearingPedestalHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_NBearings {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_NBearings", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_NBearings1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_NBearings1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_NBearings2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_NBearings2", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_RightmostBearingOffset {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_RightmostBearingOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_RightmostBearingOffset1 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_RightmostBearingOffset1", resourceCulture);
            }
        }
        
        public static string BParameterName_Bearings_RightmostBearingOffset2 {
            get {
                return ResourceManager.GetString("BParameterName_Bearings_RightmostBearingOffset2", resourceCulture);
            }
        }
        
        public static string BParameterName_BottomAngle {
            get {
                return ResourceManager.GetString("BParameterName_BottomAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_BottomHeight {
            get {
                return ResourceManager.GetString("BParameterName_BottomHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_BottomSlopeHeight {
            get {
                return ResourceManager.GetString("BParameterName_BottomSlopeHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_BottomWidth {
            get {
                return ResourceManager.GetString("BParameterName_BottomWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_CenterWidth {
            get {
                return ResourceManager.GetString("BParameterName_CenterWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_Depth {
            get {
                return ResourceManager.GetString("BParameterName_Depth", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontGirderDistance {
            get {
                return ResourceManager.GetString("BParameterName_FrontGirderDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontGirderEndOffset {
            get {
                return ResourceManager.GetString("BParameterName_FrontGirderEndOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontHaunchDistance {
            get {
                return ResourceManager.GetString("BParameterName_FrontHaunchDistance", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontLeftGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_FrontLeftGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontLeftHaunchOffset {
            get {
                return ResourceManager.GetString("BParameterName_FrontLeftHaunchOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontRightGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_FrontRightGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_FrontRightHaunchOffset {
            get {
                return ResourceManager.GetString("BParameterName_FrontRightHaunchOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_GirderDistanceOnSpan {
            get {
                return ResourceManager.GetString("BParameterName_GirderDistanceOnSpan", resourceCulture);
            }
        }
        
        public static string BParameterName_GirderDistanceOnSupport {
            get {
                return ResourceManager.GetString("BParameterName_GirderDistanceOnSupport", resourceCulture);
            }
        }
        
        public static string BParameterName_GirderEndOffset {
            get {
                return ResourceManager.GetString("BParameterName_GirderEndOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_GroundLevel {
            get {
                return ResourceManager.GetString("BParameterName_GroundLevel", resourceCulture);
            }
        }
        
        public static string BParameterName_GroundLevelOffset {
            get {
                return ResourceManager.GetString("BParameterName_GroundLevelOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_HaunchAngle {
            get {
                return ResourceManager.GetString("BParameterName_HaunchAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_HaunchHeightWithAngle {
            get {
                return ResourceManager.GetString("BParameterName_HaunchHeightWithAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_HaunchMinHeight {
            get {
                return ResourceManager.GetString("BParameterName_HaunchMinHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_HaunchWidth {
            get {
                return ResourceManager.GetString("BParameterName_HaunchWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_Height {
            get {
                return ResourceManager.GetString("BParameterName_Height", resourceCulture);
            }
        }
        
        public static string BParameterName_HorizontalOffset {
            get {
                return ResourceManager.GetString("BParameterName_HorizontalOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftAlignmentOffset {
            get {
                return ResourceManager.GetString("BParameterName_LeftAlignmentOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftAngle {
            get {
                return ResourceManager.GetString("BParameterName_LeftAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftBearingOffset {
            get {
                return ResourceManager.GetString("BParameterName_LeftBearingOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftBearingPedestalOffset {
            get {
                return ResourceManager.GetString("BParameterName_LeftBearingPedestalOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftmostGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_LeftmostGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftSlope {
            get {
                return ResourceManager.GetString("BParameterName_LeftSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftSlopeAngle {
            get {
                return ResourceManager.GetString("BParameterName_LeftSlopeAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_LeftWidth {
            get {
                return ResourceManager.GetString("BParameterName_LeftWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_NGirders {
            get {
                return ResourceManager.GetString("BParameterName_NGirders", resourceCulture);
            }
        }
        
        public static string BParameterName_OnSupportElement_OffsetFromSupportStation {
            get {
                return ResourceManager.GetString("BParameterName_OnSupportElement_OffsetFromSupportStation", resourceCulture);
            }
        }
        
        public static string BParameterName_Pier_Cap_Height {
            get {
                return ResourceManager.GetString("BParameterName_Pier_Cap_Height", resourceCulture);
            }
        }
        
        public static string BParameterName_Pier_CapHeight {
            get {
                return ResourceManager.GetString("BParameterName_Pier_CapHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Pier_Depth {
            get {
                return ResourceManager.GetString("BParameterName_Pier_Depth", resourceCulture);
            }
        }
        
        public static string BParameterName_Pier_WallHeight {
            get {
                return ResourceManager.GetString("BParameterName_Pier_WallHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_PierCapThickness {
            get {
                return ResourceManager.GetString("BParameterName_PierCapThickness", resourceCulture);
            }
        }
        
        public static string BParameterName_RightAlignmentOffset {
            get {
                return ResourceManager.GetString("BParameterName_RightAlignmentOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_RightAngle {
            get {
                return ResourceManager.GetString("BParameterName_RightAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_RightBearingOffset {
            get {
                return ResourceManager.GetString("BParameterName_RightBearingOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_RightBearingPedestalOffset {
            get {
                return ResourceManager.GetString("BParameterName_RightBearingPedestalOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_RightmostGirderOffset {
            get {
                return ResourceManager.GetString("BParameterName_RightmostGirderOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_RightSlope {
            get {
                return ResourceManager.GetString("BParameterName_RightSlope", resourceCulture);
            }
        }
        
        public static string BParameterName_RightSlopeAngle {
            get {
                return ResourceManager.GetString("BParameterName_RightSlopeAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_RightWidth {
            get {
                return ResourceManager.GetString("BParameterName_RightWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_RoadwayEndOffset {
            get {
                return ResourceManager.GetString("BParameterName_RoadwayEndOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_SkewAngle {
            get {
                return ResourceManager.GetString("BParameterName_SkewAngle", resourceCulture);
            }
        }
        
        public static string BParameterName_Station {
            get {
                return ResourceManager.GetString("BParameterName_Station", resourceCulture);
            }
        }
        
        public static string BParameterName_TopFlangeHeight {
            get {
                return ResourceManager.GetString("BParameterName_TopFlangeHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_TopHeight {
            get {
                return ResourceManager.GetString("BParameterName_TopHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_TopSlopeHeight {
            get {
                return ResourceManager.GetString("BParameterName_TopSlopeHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_TopWidth {
            get {
                return ResourceManager.GetString("BParameterName_TopWidth", resourceCulture);
            }
        }
        
        public static string BParameterName_VerticalOffset {
            get {
                return ResourceManager.GetString("BParameterName_VerticalOffset", resourceCulture);
            }
        }
        
        public static string BParameterName_WallHeight {
            get {
                return ResourceManager.GetString("BParameterName_WallHeight", resourceCulture);
            }
        }
        
        public static string BParameterName_Width {
            get {
                return ResourceManager.GetString("BParameterName_Width", resourceCulture);
            }
        }
        
        public static string ElementName_Abutment {
            get {
                return ResourceManager.GetString("ElementName_Abutment", resourceCulture);
            }
        }
        
        public static string ElementName_Barrier {
            get {
                return ResourceManager.GetString("ElementName_Barrier", resourceCulture);
            }
        }
        
        public static string ElementName_BBearing {
            get {
                return ResourceManager.GetString("ElementName_BBearing", resourceCulture);
            }
        }
        
        public static string ElementName_BBearingPedestal {
            get {
                return ResourceManager.GetString("ElementName_BBearingPedestal", resourceCulture);
            }
        }
        
        public static string ElementName_BBearingPedestalSet {
            get {
                return ResourceManager.GetString("ElementName_BBearingPedestalSet", resourceCulture);
            }
        }
        
        public static string ElementName_BBearings {
            get {
                return ResourceManager.GetString("ElementName_BBearings", resourceCulture);
            }
        }
        
        public static string ElementName_BBearingSet {
            get {
                return ResourceManager.GetString("ElementName_BBearingSet", resourceCulture);
            }
        }
        
        public static string ElementName_BGirder {
            get {
                return ResourceManager.GetString("ElementName_BGirder", resourceCulture);
            }
        }
        
        public static string ElementName_BGirderSet {
            get {
                return ResourceManager.GetString("ElementName_BGirderSet", resourceCulture);
            }
        }
        
        public static string ElementName_BHaunch {
            get {
                return ResourceManager.GetString("ElementName_BHaunch", resourceCulture);
            }
        }
        
        public static string ElementName_BHaunchSet {
            get {
                return ResourceManager.GetString("ElementName_BHaunchSet", resourceCulture);
            }
        }
        
        public static string ElementName_Deck {
            get {
                return ResourceManager.GetString("ElementName_Deck", resourceCulture);
            }
        }
        
        public static string ElementName_On {
            get {
                return ResourceManager.GetString("ElementName_On", resourceCulture);
            }
        }
        
        public static string ElementName_Pier {
            get {
                return ResourceManager.GetString("ElementName_Pier", resourceCulture);
            }
        }
        
        public static string ElementName_Roadway {
            get {
                return ResourceManager.GetString("ElementName_Roadway", resourceCulture);
            }
        }
        
        public static string ElementName_RoadWrapper {
            get {
                return ResourceManager.GetString("ElementName_RoadWrapper", resourceCulture);
            }
        }
        
        public static string ElementName_Span {
            get {
                return ResourceManager.GetString("ElementName_Span", resourceCulture);
            }
        }
        
        public static string ElementStationLiesAheadTheEndStation {
            get {
                return ResourceManager.GetString("ElementStationLiesAheadTheEndStation", resourceCulture);
            }
        }
        
        public static string ElementStationLiesAheadTheStartStation {
            get {
                return ResourceManager.GetString("ElementStationLiesAheadTheStartStation", resourceCulture);
            }
        }
        
        public static string ElementStationLiesBehindTheEndStation {
            get {
                return ResourceManager.GetString("ElementStationLiesBehindTheEndStation", resourceCulture);
            }
        }
        
        public static string ElementStationLiesBehindTheStartStation {
            get {
                return ResourceManager.GetString("ElementStationLiesBehindTheStartStation", resourceCulture);
            }
        }
        
        public static string ParameterNotFound {
            get {
                return ResourceManager.GetString("ParameterNotFound", resourceCulture);
            }
        }
        
        public static string RoadEndStationMovedBackward {
            get {
                return ResourceManager.GetString("RoadEndStationMovedBackward", resourceCulture);
            }
        }
        
        public static string RoadEndStationMovedForward {
            get {
                return ResourceManager.GetString("RoadEndStationMovedForward", resourceCulture);
            }
        }
        
        public static string RoadStartStationMovedBackward {
            get {
                return ResourceManager.GetString("RoadStartStationMovedBackward", resourceCulture);
            }
        }
        
        public static string RoadStartStationMovedForward {
            get {
                return ResourceManager.GetString("RoadStartStationMovedForward", resourceCulture);
            }
        }
    }
}
