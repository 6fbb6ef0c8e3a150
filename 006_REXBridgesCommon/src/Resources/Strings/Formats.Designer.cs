namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed string resources (the set's .resx is not in the first commit; its entries are looked up by name).
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Formats {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Formats() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.Formats", typeof(Formats).Assembly);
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
        
        public static string BBridge_Name {
            get {
                return ResourceManager.GetString("BBridge_Name", resourceCulture);
            }
        }
        
        public static string BElementRevitMass_MassFamilyName {
            get {
                return ResourceManager.GetString("BElementRevitMass_MassFamilyName", resourceCulture);
            }
        }
        
        public static string BParameterControl_Symbol {
            get {
                return ResourceManager.GetString("BParameterControl_Symbol", resourceCulture);
            }
        }
        
        public static string BXyz {
            get {
                return ResourceManager.GetString("BXyz", resourceCulture);
            }
        }
        
        public static string RoadPart_ObjectName {
            get {
                return ResourceManager.GetString("RoadPart_ObjectName", resourceCulture);
            }
        }
    }
}
