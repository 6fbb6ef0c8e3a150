namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed string resources (the set's .resx is not in the first commit; its entries are looked up by name).
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Validation {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Validation() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.Validation", typeof(Validation).Assembly);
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
        
        public static string NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS {
            get {
                return ResourceManager.GetString("NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS", resourceCulture);
            }
        }
        
        public static string NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS {
            get {
                return ResourceManager.GetString("NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_BETWEEN {
            get {
                return ResourceManager.GetString("SHOULD_BE_BETWEEN", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_DIFFERENT_FROM {
            get {
                return ResourceManager.GetString("SHOULD_BE_DIFFERENT_FROM", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_EQUAL_TO {
            get {
                return ResourceManager.GetString("SHOULD_BE_EQUAL_TO", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_GREATER_THAN {
            get {
                return ResourceManager.GetString("SHOULD_BE_GREATER_THAN", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_GREATER_THAN_OR_EQAL {
            get {
                return ResourceManager.GetString("SHOULD_BE_GREATER_THAN_OR_EQAL", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_LESS_THAN {
            get {
                return ResourceManager.GetString("SHOULD_BE_LESS_THAN", resourceCulture);
            }
        }
        
        public static string SHOULD_BE_LESS_THAN_OR_EQUAL {
            get {
                return ResourceManager.GetString("SHOULD_BE_LESS_THAN_OR_EQUAL", resourceCulture);
            }
        }
        
        public static string Validation_Calculated {
            get {
                return ResourceManager.GetString("Validation_Calculated", resourceCulture);
            }
        }
        
        public static string Validation_Change {
            get {
                return ResourceManager.GetString("Validation_Change", resourceCulture);
            }
        }
        
        public static string Validation_DeckMissingAtStation {
            get {
                return ResourceManager.GetString("Validation_DeckMissingAtStation", resourceCulture);
            }
        }
        
        public static string Validation_PositionOf {
            get {
                return ResourceManager.GetString("Validation_PositionOf", resourceCulture);
            }
        }
        
        public static string Validation_RoadEnd {
            get {
                return ResourceManager.GetString("Validation_RoadEnd", resourceCulture);
            }
        }
        
        public static string Validation_RoadStart {
            get {
                return ResourceManager.GetString("Validation_RoadStart", resourceCulture);
            }
        }
        
        public static string Validation_ToCorrectThis {
            get {
                return ResourceManager.GetString("Validation_ToCorrectThis", resourceCulture);
            }
        }
        
        public static string Validation_Value {
            get {
                return ResourceManager.GetString("Validation_Value", resourceCulture);
            }
        }
        
        public static string MinHeight_ValidationError {
            get {
                return ResourceManager.GetString("MinHeight_ValidationError", resourceCulture);
            }
        }
        
        public static string GroundLevelOffset_ValidationError {
            get {
                return ResourceManager.GetString("GroundLevelOffset_ValidationError", resourceCulture);
            }
        }
    }
}
