namespace REX.Bridges.Common.Resources.Strings {
    /// <summary>
    ///   Strongly-typed string resources (the set's .resx is not in the first commit; its entries are looked up by name).
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class BCivilRoadDefinitionForm {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal BCivilRoadDefinitionForm() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BCivilRoadDefinitionForm", typeof(BCivilRoadDefinitionForm).Assembly);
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
        
        public static string cm {
            get {
                return ResourceManager.GetString("cm", resourceCulture);
            }
        }
        
        public static string dm {
            get {
                return ResourceManager.GetString("dm", resourceCulture);
            }
        }
        
        public static string ft {
            get {
                return ResourceManager.GetString("ft", resourceCulture);
            }
        }
        
        public static string inch {
            get {
                return ResourceManager.GetString("inch", resourceCulture);
            }
        }
        
        public static string km {
            get {
                return ResourceManager.GetString("km", resourceCulture);
            }
        }
        
        public static string m {
            get {
                return ResourceManager.GetString("m", resourceCulture);
            }
        }
        
        public static string mile {
            get {
                return ResourceManager.GetString("mile", resourceCulture);
            }
        }
        
        public static string mm {
            get {
                return ResourceManager.GetString("mm", resourceCulture);
            }
        }
        
        public static string yd {
            get {
                return ResourceManager.GetString("yd", resourceCulture);
            }
        }
    }
}
