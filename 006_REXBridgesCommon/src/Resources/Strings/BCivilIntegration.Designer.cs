namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed string resources (the set's .resx is not in the first commit; its entries are looked up by name).
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class BCivilIntegration {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal BCivilIntegration() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BCivilIntegration", typeof(BCivilIntegration).Assembly);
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
        
        public static string baselinePrefix {
            get {
                return ResourceManager.GetString("baselinePrefix", resourceCulture);
            }
        }
        
        public static string baselineSuffix {
            get {
                return ResourceManager.GetString("baselineSuffix", resourceCulture);
            }
        }
        
        public static string errorBaseLine {
            get {
                return ResourceManager.GetString("errorBaseLine", resourceCulture);
            }
        }
        
        public static string errorMessageADSKControlHeader {
            get {
                return ResourceManager.GetString("errorMessageADSKControlHeader", resourceCulture);
            }
        }
        
        public static string errorMessageBoxHeader {
            get {
                return ResourceManager.GetString("errorMessageBoxHeader", resourceCulture);
            }
        }
        
        public static string errorRegionNotSelected {
            get {
                return ResourceManager.GetString("errorRegionNotSelected", resourceCulture);
            }
        }
        
        public static string noCorridors {
            get {
                return ResourceManager.GetString("noCorridors", resourceCulture);
            }
        }
        
        public static string profilemustBeSet {
            get {
                return ResourceManager.GetString("profilemustBeSet", resourceCulture);
            }
        }
        
        public static string windowTitle {
            get {
                return ResourceManager.GetString("windowTitle", resourceCulture);
            }
        }
    }
}
