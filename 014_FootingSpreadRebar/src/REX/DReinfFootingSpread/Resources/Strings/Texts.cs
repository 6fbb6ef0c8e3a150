/*
 * Looks up localized text for the footing reinforcement module, by key, from the embedded resource
 * set named REX.DReinfFootingSpread.Resources.Strings.Texts in this assembly. Every accessor goes
 * through the lazily created Manager and passes the shared static culture, so all lookups follow
 * one culture setting. When that culture is null, ResourceManager.GetString uses the current
 * thread's UI culture. A key missing for a specific culture falls back through its parent cultures
 * to the neutral resources. No call order is needed, because the first accessor call builds the
 * manager on demand.
 */
namespace REX.DReinfFootingSpread.Resources.Strings {
    /// <summary>
    /// Holds only static resource accessors and keeps no per-instance state, so callers use the
    /// type itself rather than instances.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class Texts {
        
        /// <summary>
        /// Cached manager shared by every accessor; it is null until Manager is first read, and
        /// after that this class never resets it.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Culture passed to each GetString call. It starts as null, which makes lookups use the
        /// thread's current UI culture. Because the field is static, setting it through Culture
        /// changes the result of every later accessor call on all threads.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// The internal constructor stops code outside this assembly from creating instances; all
        /// members are static, so an instance would have no use.
        /// </summary>
        internal Texts() {
        }
        
        /// <summary>
        /// Builds the ResourceManager on first access and caches it. The base name must match the
        /// embedded resource's full name, namespace included; otherwise GetString throws
        /// MissingManifestResourceException when a string is requested.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager Manager {
            get {
                // The null check and the assignment are not locked. Two threads reading Manager
                // for the first time at once may each build a manager for the same base name, and
                // the field keeps whichever assignment ran last.
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DReinfFootingSpread.Resources.Strings.Texts", typeof(Texts).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        /// Overrides the culture for every accessor below. Assigning null restores the default of
        /// following CurrentUICulture. Assigning a French culture, for example, makes ComboNullText
        /// return the French entry if a satellite resource supplies one, and the neutral text
        /// otherwise.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        /// Each accessor reads one key at call time and caches nothing, so a culture change takes
        /// effect on the next call. GetString returns null when the key is absent from the culture
        /// and all its fallbacks, so callers may receive null.
        /// </summary>
        internal static string ComboNullText() {
            return Manager.GetString("ComboNull", resourceCulture);
        }
        
        internal static string DemoVersionInfoText() {
            return Manager.GetString("DemoVersionInfo", resourceCulture);
        }
        
        internal static string EmptyMaterialText() {
            return Manager.GetString("EmptyMaterial", resourceCulture);
        }
        
        internal static string ErrorBarNormMismatchedText() {
            return Manager.GetString("ErrorBarNormMismatched", resourceCulture);
        }
        
        internal static string ErrorBarsGenerText() {
            return Manager.GetString("ErrorBarsGener", resourceCulture);
        }
        
        internal static string ErrorCheckGeomText() {
            return Manager.GetString("ErrorCheckGeom", resourceCulture);
        }
        
        internal static string ErrorCheckReinfText() {
            return Manager.GetString("ErrorCheckReinf", resourceCulture);
        }
        
        internal static string ErrorDowelGenerText() {
            return Manager.GetString("ErrorDowelGener", resourceCulture);
        }
        
        internal static string ErrorElementText() {
            return Manager.GetString("ErrorElement", resourceCulture);
        }
        
        internal static string ErrorElementGeomText() {
            return Manager.GetString("ErrorElementGeom", resourceCulture);
        }
        
        internal static string ErrorElementSpanText() {
            return Manager.GetString("ErrorElementSpan", resourceCulture);
        }
        
        internal static string ErrorGeomInRobotText() {
            return Manager.GetString("ErrorGeomInRobot", resourceCulture);
        }
        
        internal static string ErrorLoadFilesDataText() {
            return Manager.GetString("ErrorLoadFilesData", resourceCulture);
        }
        
        internal static string ErrorReinforcementFootText() {
            return Manager.GetString("ErrorReinforcementFoot", resourceCulture);
        }
        
        internal static string ErrorReinforcementFootingText() {
            return Manager.GetString("ErrorReinforcementFooting", resourceCulture);
        }
        
        internal static string ErrorReinforcementInfoText() {
            return Manager.GetString("ErrorReinforcementInfo", resourceCulture);
        }
        
        internal static string ErrorSectionInCompleteText() {
            return Manager.GetString("ErrorSectionInComplete", resourceCulture);
        }
        
        internal static string ErrorSelectText() {
            return Manager.GetString("ErrorSelect", resourceCulture);
        }
        
        internal static string ErrorSelectTypeText() {
            return Manager.GetString("ErrorSelectType", resourceCulture);
        }
        
        internal static string ErrorStirrGenerText() {
            return Manager.GetString("ErrorStirrGener", resourceCulture);
        }
        
        internal static string ErrorTypeReinfHookText() {
            return Manager.GetString("ErrorTypeReinfHook", resourceCulture);
        }
        
        internal static string ErrorTypeReinfShapeText() {
            return Manager.GetString("ErrorTypeReinfShape", resourceCulture);
        }
        
        internal static string FormTypeMaterialNullText() {
            return Manager.GetString("FormTypeMaterialNull", resourceCulture);
        }
        
        internal static string GeomDescElemNameText() {
            return Manager.GetString("GeomDescElemName", resourceCulture);
        }
        
        internal static string ListType1Text() {
            return Manager.GetString("ListType1", resourceCulture);
        }
        
        internal static string ListType2Text() {
            return Manager.GetString("ListType2", resourceCulture);
        }
        
        internal static string ListType3Text() {
            return Manager.GetString("ListType3", resourceCulture);
        }
        
        internal static string ListType4Text() {
            return Manager.GetString("ListType4", resourceCulture);
        }
        
        internal static string ListType5Text() {
            return Manager.GetString("ListType5", resourceCulture);
        }
        
        internal static string ListType6Text() {
            return Manager.GetString("ListType6", resourceCulture);
        }
        
        /// <summary>
        /// The resource key carries an MSG_ prefix that the method name leaves out. Renaming the
        /// method leaves the key untouched, because the key string alone decides which entry is
        /// read.
        /// </summary>
        internal static string GeometryIsUnsupportedText() {
            return Manager.GetString("MSG_GeometryIsUnsupported", resourceCulture);
        }
        
        /// <summary>
        /// The key is used exactly as written here and must match the entry name in the resource
        /// file character for character; by default the lookup is case-sensitive.
        /// </summary>
        internal static string GeometryChangedText() {
            return Manager.GetString("MSG_GometryChanged", resourceCulture);
        }
        
        internal static string RegionalSettingsChangedText() {
            return Manager.GetString("MSG_RegionalSettingsChanged", resourceCulture);
        }
        
        internal static string RegionalSettingsChanged2Text() {
            return Manager.GetString("MSG_RegionalSettingsChanged2", resourceCulture);
        }
        
        internal static string RobotCouldNotReadFileText() {
            return Manager.GetString("MSG_Robot_CouldNotReadREXFile", resourceCulture);
        }
        
        internal static string RobotGetGeometryFromRxdText() {
            return Manager.GetString("MSG_Robot_GetGeometryFromRXD", resourceCulture);
        }
        
        internal static string NameFootText() {
            return Manager.GetString("NameFoot", resourceCulture);
        }
        
        internal static string NameHookText() {
            return Manager.GetString("NameHook", resourceCulture);
        }
        
        /// <summary>
        /// Here too the method name and the key are spelled differently. Editing only one side,
        /// either the key here or the entry name in the resource file, makes this method return
        /// null.
        /// </summary>
        internal static string ProgressGrupingText() {
            return Manager.GetString("ProgerssGruping", resourceCulture);
        }
        
        internal static string ProgressDeleteText() {
            return Manager.GetString("ProgressDelete", resourceCulture);
        }
        
        internal static string ProgressExportToRobotText() {
            return Manager.GetString("ProgressExportToRobot", resourceCulture);
        }
        
        internal static string ProgressGeneratedText() {
            return Manager.GetString("ProgressGenerated", resourceCulture);
        }
        
        internal static string ProgressHeaderText() {
            return Manager.GetString("ProgressHeader", resourceCulture);
        }
        
        internal static string ProgressImportFromRobotText() {
            return Manager.GetString("ProgressImportFromRobot", resourceCulture);
        }
        
        internal static string RebarDescArbitBarText() {
            return Manager.GetString("RebarDescArbitBar", resourceCulture);
        }
        
        internal static string RebarDescArbitStirText() {
            return Manager.GetString("RebarDescArbitStir", resourceCulture);
        }
        
        /// <summary>
        /// Top and bottom bar descriptions come in numbered pairs. The 1 and 2 suffixes select
        /// separate keys, and each key is resolved on its own under the same culture.
        /// </summary>
        internal static string RebarDescBottomBar1Text() {
            return Manager.GetString("RebarDescBottonBar1", resourceCulture);
        }
        
        internal static string RebarDescBottomBar2Text() {
            return Manager.GetString("RebarDescBottonBar2", resourceCulture);
        }
        
        internal static string RebarDescDowelText() {
            return Manager.GetString("RebarDescDowel", resourceCulture);
        }
        
        internal static string RebarDescStirrupText() {
            return Manager.GetString("RebarDescStirrup", resourceCulture);
        }
        
        internal static string RebarDescTopBar1Text() {
            return Manager.GetString("RebarDescTopBar1", resourceCulture);
        }
        
        internal static string RebarDescTopBar2Text() {
            return Manager.GetString("RebarDescTopBar2", resourceCulture);
        }
        
        /// <summary>
        /// The module description comes from the REX_-prefixed key. Like every accessor, it returns
        /// text for the culture in effect at the moment of the call, not at startup.
        /// </summary>
        internal static string ModuleDescriptionText() {
            return Manager.GetString("REX_ModuleDescription", resourceCulture);
        }
        
        internal static string RobotVersionInfoText() {
            return Manager.GetString("ROBOT_VersionInfo", resourceCulture);
        }
        
        /// <summary>
        /// The accessors from here down follow the same pattern. Adding a new text means adding a
        /// matching entry to the resource file and a method that passes its exact key.
        /// </summary>
        internal static string CreateFootingCommandText() {
            return Manager.GetString("CreateFootingCommand", resourceCulture);
        }
        
        internal static string DefaultElementNameText() {
            return Manager.GetString("DefaultElementName", resourceCulture);
        }
        
        internal static string ErrorCaptionText() {
            return Manager.GetString("ErrorCaption", resourceCulture);
        }
        
        internal static string ProgressInfoText() {
            return Manager.GetString("ProgressInfo", resourceCulture);
        }
        
        internal static string StandardBarText() {
            return Manager.GetString("StandardBar", resourceCulture);
        }
        
        /// <summary>
        /// A null result here, as for any key, means the entry is missing from both the resolved
        /// culture and the neutral resources.
        /// </summary>
        internal static string StirrupTieText() {
            return Manager.GetString("StirrupTie", resourceCulture);
        }
    }
}
