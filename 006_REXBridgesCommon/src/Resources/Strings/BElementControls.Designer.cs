namespace REX.Bridges.Common.Resources.Strings
{
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BElementControls     {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BElementControls() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BElementControls", typeof(BElementControls).Assembly);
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
        
        public static string AllParametersOK {
            get {
                return ResourceManager.GetString("AllParametersOK", resourceCulture);
            }
        }
        
        public static string BElementCheckBoxesControl_CopyFromFirstCheckBox {
            get {
                return ResourceManager.GetString("BElementCheckBoxesControl_CopyFromFirstCheckBox", resourceCulture);
            }
        }
        
        public static string BElementLinkLabelsControl_MoreParametersLinkLabel {
            get {
                return ResourceManager.GetString("BElementLinkLabelsControl_MoreParametersLinkLabel", resourceCulture);
            }
        }
        
        public static string BFamilyTypeControl_FamilyNameLabel {
            get {
                return ResourceManager.GetString("BFamilyTypeControl_FamilyNameLabel", resourceCulture);
            }
        }
        
        public static string BFamilyTypeControl_FamilyTypeNameLabel {
            get {
                return ResourceManager.GetString("BFamilyTypeControl_FamilyTypeNameLabel", resourceCulture);
            }
        }
        
        public static string CloseButton {
            get {
                return ResourceManager.GetString("CloseButton", resourceCulture);
            }
        }
        
        public static string DebugMenuItem {
            get {
                return ResourceManager.GetString("DebugMenuItem", resourceCulture);
            }
        }
        
        public static string LoadTemplateMenuItem {
            get {
                return ResourceManager.GetString("LoadTemplateMenuItem", resourceCulture);
            }
        }
        
        public static string SaveTemplateMenuItem {
            get {
                return ResourceManager.GetString("SaveTemplateMenuItem", resourceCulture);
            }
        }
        
        public static string ValidateMenuItem {
            get {
                return ResourceManager.GetString("ValidateMenuItem", resourceCulture);
            }
        }
        
        public static string ValidateRevitMenuItem {
            get {
                return ResourceManager.GetString("ValidateRevitMenuItem", resourceCulture);
            }
        }
        
        public static string ValidateSelectedElementRevitMenuItem {
            get {
                return ResourceManager.GetString("ValidateSelectedElementRevitMenuItem", resourceCulture);
            }
        }
        
        public static string ValidationsMainMenuItem {
            get {
                return ResourceManager.GetString("ValidationsMainMenuItem", resourceCulture);
            }
        }
    }
}
