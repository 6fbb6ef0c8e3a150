namespace REX.Bridges.Common.Resources.Strings
{
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BElementCategory     {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BElementCategory() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BElementCategory", typeof(BElementCategory).Assembly);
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
        
        public static string Abutment_BearingWallCrossSectionSlope_Flat {
            get {
                return ResourceManager.GetString("Abutment_BearingWallCrossSectionSlope_Flat", resourceCulture);
            }
        }
        
        public static string Abutment_BearingWallCrossSectionSlope_Sloped {
            get {
                return ResourceManager.GetString("Abutment_BearingWallCrossSectionSlope_Sloped", resourceCulture);
            }
        }
        
        public static string Abutment_Type {
            get {
                return ResourceManager.GetString("Abutment_Type", resourceCulture);
            }
        }
        
        public static string Abutment_Type_NoWings {
            get {
                return ResourceManager.GetString("Abutment_Type_NoWings", resourceCulture);
            }
        }
        
        public static string Abutment_Type_WithWings {
            get {
                return ResourceManager.GetString("Abutment_Type_WithWings", resourceCulture);
            }
        }
        
        public static string Barrier_Type {
            get {
                return ResourceManager.GetString("Barrier_Type", resourceCulture);
            }
        }
        
        public static string Barrier_Type_Sloped {
            get {
                return ResourceManager.GetString("Barrier_Type_Sloped", resourceCulture);
            }
        }
        
        public static string Barrier_Type_Unsloped {
            get {
                return ResourceManager.GetString("Barrier_Type_Unsloped", resourceCulture);
            }
        }
        
        public static string BearingPedestalWidth_ExtendedToBoundaries {
            get {
                return ResourceManager.GetString("BearingPedestalWidth_ExtendedToBoundaries", resourceCulture);
            }
        }
        
        public static string BearingPedestalWidth_NotExtended {
            get {
                return ResourceManager.GetString("BearingPedestalWidth_NotExtended", resourceCulture);
            }
        }
        
        public static string BElement_Type {
            get {
                return ResourceManager.GetString("BElement_Type", resourceCulture);
            }
        }
        
        public static string BElementType_Abutment {
            get {
                return ResourceManager.GetString("BElementType_Abutment", resourceCulture);
            }
        }
        
        public static string BElementType_Barrier {
            get {
                return ResourceManager.GetString("BElementType_Barrier", resourceCulture);
            }
        }
        
        public static string BElementType_Bearing {
            get {
                return ResourceManager.GetString("BElementType_Bearing", resourceCulture);
            }
        }
        
        public static string BElementType_BearingPedestal {
            get {
                return ResourceManager.GetString("BElementType_BearingPedestal", resourceCulture);
            }
        }
        
        public static string BElementType_Deck {
            get {
                return ResourceManager.GetString("BElementType_Deck", resourceCulture);
            }
        }
        
        public static string BElementType_Girder {
            get {
                return ResourceManager.GetString("BElementType_Girder", resourceCulture);
            }
        }
        
        public static string BElementType_Haunch {
            get {
                return ResourceManager.GetString("BElementType_Haunch", resourceCulture);
            }
        }
        
        public static string BElementType_Pier {
            get {
                return ResourceManager.GetString("BElementType_Pier", resourceCulture);
            }
        }
        
        public static string BElementType_Roadway {
            get {
                return ResourceManager.GetString("BElementType_Roadway", resourceCulture);
            }
        }
        
        public static string Deck_ConstHeight {
            get {
                return ResourceManager.GetString("Deck_ConstHeight", resourceCulture);
            }
        }
        
        public static string Deck_Flat {
            get {
                return ResourceManager.GetString("Deck_Flat", resourceCulture);
            }
        }
        
        public static string Deck_Type {
            get {
                return ResourceManager.GetString("Deck_Type", resourceCulture);
            }
        }
        
        public static string Deck_VariableHeight {
            get {
                return ResourceManager.GetString("Deck_VariableHeight", resourceCulture);
            }
        }
        
        public static string Girder_Concrete {
            get {
                return ResourceManager.GetString("Girder_Concrete", resourceCulture);
            }
        }
        
        public static string Girder_NonSymmetric {
            get {
                return ResourceManager.GetString("Girder_NonSymmetric", resourceCulture);
            }
        }
        
        public static string Girder_Steel {
            get {
                return ResourceManager.GetString("Girder_Steel", resourceCulture);
            }
        }
        
        public static string Girder_Symmetric {
            get {
                return ResourceManager.GetString("Girder_Symmetric", resourceCulture);
            }
        }
        
        public static string Girder_SymmetryType {
            get {
                return ResourceManager.GetString("Girder_SymmetryType", resourceCulture);
            }
        }
        
        public static string Girder_Type {
            get {
                return ResourceManager.GetString("Girder_Type", resourceCulture);
            }
        }
        
        public static string Haunch_AngleAndStraight {
            get {
                return ResourceManager.GetString("Haunch_AngleAndStraight", resourceCulture);
            }
        }
        
        public static string Haunch_AngleOnly {
            get {
                return ResourceManager.GetString("Haunch_AngleOnly", resourceCulture);
            }
        }
        
        public static string Haunch_Straight {
            get {
                return ResourceManager.GetString("Haunch_Straight", resourceCulture);
            }
        }
        
        public static string Haunch_Type {
            get {
                return ResourceManager.GetString("Haunch_Type", resourceCulture);
            }
        }
        
        public static string PierCapCrossSectionSlope_Flat {
            get {
                return ResourceManager.GetString("PierCapCrossSectionSlope_Flat", resourceCulture);
            }
        }
        
        public static string PierCapCrossSectionSlope_Sloped {
            get {
                return ResourceManager.GetString("PierCapCrossSectionSlope_Sloped", resourceCulture);
            }
        }
        
        public static string Roadway_ConstHeight {
            get {
                return ResourceManager.GetString("Roadway_ConstHeight", resourceCulture);
            }
        }
        
        public static string Roadway_Type {
            get {
                return ResourceManager.GetString("Roadway_Type", resourceCulture);
            }
        }
        
        public static string Roadway_VariableHeight {
            get {
                return ResourceManager.GetString("Roadway_VariableHeight", resourceCulture);
            }
        }
        
        public static string Slope_Sub {
            get {
                return ResourceManager.GetString("Slope_Sub", resourceCulture);
            }
        }
        
        public static string Slope_Super {
            get {
                return ResourceManager.GetString("Slope_Super", resourceCulture);
            }
        }
        
        public static string Slope_Type {
            get {
                return ResourceManager.GetString("Slope_Type", resourceCulture);
            }
        }
        
        public static string Slope_Type_NoSlope {
            get {
                return ResourceManager.GetString("Slope_Type_NoSlope", resourceCulture);
            }
        }
        
        public static string Slope_Type_OneSlope {
            get {
                return ResourceManager.GetString("Slope_Type_OneSlope", resourceCulture);
            }
        }
        
        public static string Slope_Type_TwoSlopes {
            get {
                return ResourceManager.GetString("Slope_Type_TwoSlopes", resourceCulture);
            }
        }
        
        public static string SpannedElement_Curved2D {
            get {
                return ResourceManager.GetString("SpannedElement_Curved2D", resourceCulture);
            }
        }
        
        public static string SpannedElement_Curved3D {
            get {
                return ResourceManager.GetString("SpannedElement_Curved3D", resourceCulture);
            }
        }
        
        public static string SpannedElement_Straight {
            get {
                return ResourceManager.GetString("SpannedElement_Straight", resourceCulture);
            }
        }
    }
}
