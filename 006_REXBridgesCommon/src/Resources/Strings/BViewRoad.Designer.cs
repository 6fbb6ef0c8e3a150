namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed and parameterized string resources.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class BViewRoad {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BViewRoad() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BViewRoad", typeof(BViewRoad).Assembly);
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
        
        public static string ViewRoadAbutment {
            get {
                return ResourceManager.GetString("ViewRoadAbutment", resourceCulture);
            }
        }
        
        public static string ViewRoadAxisXName {
            get {
                return ResourceManager.GetString("ViewRoadAxisXName", resourceCulture);
            }
        }
        
        public static string ViewRoadLegend_Road {
            get {
                return ResourceManager.GetString("ViewRoadLegend_Road", resourceCulture);
            }
        }
        
        public static string ViewRoadLegend_RoadProfile {
            get {
                return ResourceManager.GetString("ViewRoadLegend_RoadProfile", resourceCulture);
            }
        }
        
        public static string ViewRoadLegend_TerainProfile {
            get {
                return ResourceManager.GetString("ViewRoadLegend_TerainProfile", resourceCulture);
            }
        }
        
        public static string ViewRoadLength {
            get {
                return ResourceManager.GetString("ViewRoadLength", resourceCulture);
            }
        }
        
        public static string ViewRoadMarkerFree {
            get {
                return ResourceManager.GetString("ViewRoadMarkerFree", resourceCulture);
            }
        }
        
        public static string ViewRoadNonName {
            get {
                return ResourceManager.GetString("ViewRoadNonName", resourceCulture);
            }
        }
        
        public static string ViewRoadPier {
            get {
                return ResourceManager.GetString("ViewRoadPier", resourceCulture);
            }
        }
        
        public static string ViewRoadStations {
            get {
                return ResourceManager.GetString("ViewRoadStations", resourceCulture);
            }
        }
        
        public static string ViewRoadTrim {
            get {
                return ResourceManager.GetString("ViewRoadTrim", resourceCulture);
            }
        }
    }
}
