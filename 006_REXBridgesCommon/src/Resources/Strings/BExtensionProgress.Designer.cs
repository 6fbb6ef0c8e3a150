namespace REX.Bridges.Common.Resources.Strings
{
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BExtensionProgress     {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BExtensionProgress() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BExtensionProgress", typeof(BExtensionProgress).Assembly);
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
        
        public static string ClosingTemporaryDocumentIndexOfCount_HeaderText {
            get {
                return ResourceManager.GetString("ClosingTemporaryDocumentIndexOfCount_HeaderText", resourceCulture);
            }
        }
        
        public static string ClosingTemporaryDocumentIndexOfCount_Text {
            get {
                return ResourceManager.GetString("ClosingTemporaryDocumentIndexOfCount_Text", resourceCulture);
            }
        }
        
        public static string CreatingBridgeElement_HeaderText {
            get {
                return ResourceManager.GetString("CreatingBridgeElement_HeaderText", resourceCulture);
            }
        }
        
        public static string CreatingBridgeElement_Text {
            get {
                return ResourceManager.GetString("CreatingBridgeElement_Text", resourceCulture);
            }
        }
        
        public static string CreatingFamilyDocument_HeaderText {
            get {
                return ResourceManager.GetString("CreatingFamilyDocument_HeaderText", resourceCulture);
            }
        }
        
        public static string CreatingFamilyDocument_Text {
            get {
                return ResourceManager.GetString("CreatingFamilyDocument_Text", resourceCulture);
            }
        }
        
        public static string CreatingFamilyInstance_HeaderText {
            get {
                return ResourceManager.GetString("CreatingFamilyInstance_HeaderText", resourceCulture);
            }
        }
        
        public static string CreatingFamilyInstance_Text {
            get {
                return ResourceManager.GetString("CreatingFamilyInstance_Text", resourceCulture);
            }
        }
        
        public static string UpdatingFamilyInstance_HeaderText {
            get {
                return ResourceManager.GetString("UpdatingFamilyInstance_HeaderText", resourceCulture);
            }
        }
        
        public static string UpdatingFamilyInstance_Text {
            get {
                return ResourceManager.GetString("UpdatingFamilyInstance_Text", resourceCulture);
            }
        }
    }
}
