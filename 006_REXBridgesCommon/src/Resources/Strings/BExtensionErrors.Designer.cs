namespace REX.Bridges.Common.Resources.Strings
{
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BExtensionErrors     {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BExtensionErrors() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BExtensionErrors", typeof(BExtensionErrors).Assembly);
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
        
        public static string BridgeCreatedByAnotherExtension_BridgeExtensionName {
            get {
                return ResourceManager.GetString("BridgeCreatedByAnotherExtension_BridgeExtensionName", resourceCulture);
            }
        }
        
        public static string CivilUnableToSerializeBridgeData {
            get {
                return ResourceManager.GetString("CivilUnableToSerializeBridgeData", resourceCulture);
            }
        }
        
        public static string CivilUnableToSerializeBridgeDescription {
            get {
                return ResourceManager.GetString("CivilUnableToSerializeBridgeDescription", resourceCulture);
            }
        }
        
        public static string CouldNotFoundFamilyFile {
            get {
                return ResourceManager.GetString("CouldNotFoundFamilyFile", resourceCulture);
            }
        }
        
        public static string CouldNotFoundFamilyFileDefaultFamilyFileWillBeUsed {
            get {
                return ResourceManager.GetString("CouldNotFoundFamilyFileDefaultFamilyFileWillBeUsed", resourceCulture);
            }
        }
        
        public static string CouldNotFoundFamilyXmlFile {
            get {
                return ResourceManager.GetString("CouldNotFoundFamilyXmlFile", resourceCulture);
            }
        }
        
        public static string ExtensionCantBeRunFromWithinFamilyFile {
            get {
                return ResourceManager.GetString("ExtensionCantBeRunFromWithinFamilyFile", resourceCulture);
            }
        }
        
        public static string ExtensionCantBeRunInDemoMode {
            get {
                return ResourceManager.GetString("ExtensionCantBeRunInDemoMode", resourceCulture);
            }
        }
        
        public static string ExtensionStartedWithMoreThanOneRoadObjectsSelected {
            get {
                return ResourceManager.GetString("ExtensionStartedWithMoreThanOneRoadObjectsSelected", resourceCulture);
            }
        }
        
        public static string ExtensionStartedWithoutAnyRoadObjectSelected {
            get {
                return ResourceManager.GetString("ExtensionStartedWithoutAnyRoadObjectSelected", resourceCulture);
            }
        }
        
        public static string RevitIsInstallWithoutServisPack {
            get {
                return ResourceManager.GetString("RevitIsInstallWithoutServisPack", resourceCulture);
            }
        }
        
        public static string RevitWasUnableToCreateLoftFormFor {
            get {
                return ResourceManager.GetString("RevitWasUnableToCreateLoftFormFor", resourceCulture);
            }
        }
        
        public static string SerializationInfoDoesNotContaintEntry_Name {
            get {
                return ResourceManager.GetString("SerializationInfoDoesNotContaintEntry_Name", resourceCulture);
            }
        }
    }
}
