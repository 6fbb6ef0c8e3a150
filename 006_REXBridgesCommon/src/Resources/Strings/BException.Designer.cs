namespace REX.Bridges.Common.Resources.Strings
{
    using System;

    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class BException     {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal BException() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.Bridges.Common.Resources.Strings.BException", typeof(BException).Assembly);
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
        
        public static string ArgumentException_ElementAlreadyExistsInTheCollection {
            get {
                return ResourceManager.GetString("ArgumentException_ElementAlreadyExistsInTheCollection", resourceCulture);
            }
        }
        
        public static string ArgumentException_ElementDoesntExistInTheCollection {
            get {
                return ResourceManager.GetString("ArgumentException_ElementDoesntExistInTheCollection", resourceCulture);
            }
        }
        
        public static string ArgumentException_NotSupportedException {
            get {
                return ResourceManager.GetString("ArgumentException_NotSupportedException", resourceCulture);
            }
        }
        
        public static string ArgumentException_SerializationInfoDoesNotContaintEntry_Name {
            get {
                return ResourceManager.GetString("ArgumentException_SerializationInfoDoesNotContaintEntry_Name", resourceCulture);
            }
        }
        
        public static string ArgumentException_SerializationInfoDoesNotContaintEntry_Name_Type {
            get {
                return ResourceManager.GetString("ArgumentException_SerializationInfoDoesNotContaintEntry_Name_Type", resourceCulture);
            }
        }
        
        public static string ArgumentException_SlopeTypeCantBeTwoSlopes {
            get {
                return ResourceManager.GetString("ArgumentException_SlopeTypeCantBeTwoSlopes", resourceCulture);
            }
        }
        
        public static string ArgumentException_StreamingContextDoesNotContaintEntry_Name {
            get {
                return ResourceManager.GetString("ArgumentException_StreamingContextDoesNotContaintEntry_Name", resourceCulture);
            }
        }
        
        public static string ArgumentException_StreamingContextDoesNotContaintEntry_Name_Type {
            get {
                return ResourceManager.GetString("ArgumentException_StreamingContextDoesNotContaintEntry_Name_Type", resourceCulture);
            }
        }
        
        public static string ArgumentException_ValueNotSupported_Value_Type {
            get {
                return ResourceManager.GetString("ArgumentException_ValueNotSupported_Value_Type", resourceCulture);
            }
        }
        
        public static string DivideByZeroException {
            get {
                return ResourceManager.GetString("DivideByZeroException", resourceCulture);
            }
        }
        
        public static string Exception_ControlHasNoParentForm {
            get {
                return ResourceManager.GetString("Exception_ControlHasNoParentForm", resourceCulture);
            }
        }
        
        public static string Exception_ExceptionChildObjectHasNoParentObject {
            get {
                return ResourceManager.GetString("Exception_ExceptionChildObjectHasNoParentObject", resourceCulture);
            }
        }
        
        public static string Exception_StreamingContextIsNotDictionarised {
            get {
                return ResourceManager.GetString("Exception_StreamingContextIsNotDictionarised", resourceCulture);
            }
        }
        
        public static string IndexOutOfRanceException_ArgumentName_Value_MinValue_MaxValue {
            get {
                return ResourceManager.GetString("IndexOutOfRanceException_ArgumentName_Value_MinValue_MaxValue", resourceCulture);
            }
        }
        
        public static string InvalidCastException_ArgumentName_Type {
            get {
                return ResourceManager.GetString("InvalidCastException_ArgumentName_Type", resourceCulture);
            }
        }
        
        public static string InvalidContextException_Type_Context {
            get {
                return ResourceManager.GetString("InvalidContextException_Type_Context", resourceCulture);
            }
        }
        
        public static string InvalidOperationException_DueTheValuesOfProperties_ArgumentNames {
            get {
                return ResourceManager.GetString("InvalidOperationException_DueTheValuesOfProperties_ArgumentNames", resourceCulture);
            }
        }
        
        public static string InvalidOperationException_SecondAttemptToSetParameterValueInOneTransaction {
            get {
                return ResourceManager.GetString("InvalidOperationException_SecondAttemptToSetParameterValueInOneTransaction", resourceCulture);
            }
        }
        
        public static string NotImplementedMethod_LinearUnitsAreNotInMeaters {
            get {
                return ResourceManager.GetString("NotImplementedMethod_LinearUnitsAreNotInMeaters", resourceCulture);
            }
        }
        
        public static string NotSupportedException_BReadOnlyDictionary {
            get {
                return ResourceManager.GetString("NotSupportedException_BReadOnlyDictionary", resourceCulture);
            }
        }
        
        public static string NotSupportedException_PropertyIsNotAssignable {
            get {
                return ResourceManager.GetString("NotSupportedException_PropertyIsNotAssignable", resourceCulture);
            }
        }
    }
}
