/*
 * Loads the module's texts on demand: the first read of ResourceManager builds one manager over
 * the assembly's Texts resources and keeps it in a static field, and every accessor then calls
 * GetString with its own key and the Culture override. A null Culture leaves the choice to the
 * current thread's CurrentUICulture. No text is cached here, so each call looks its string up
 * again and a Culture change shows on the very next call.
 */
namespace REX.DSteelConnB2CEP.Resources.Strings {
    /// <summary>
    ///   The texts of the end-plate joint module, looked up by name in the module's string
    ///   resources (REX.DSteelConnB2CEP.Resources.Strings.Texts), in the form its callers use:
    ///   one method per text. The accessors from BoltsTitle on are named by their use; the keys
    ///   they look up are the scrambled names they had, which the resources do not hold.
    /// </summary>
    public class Texts {
        /// <summary>
        /// Null until ResourceManager is first read; after that one manager serves every accessor
        /// for as long as the class stays loaded.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Null by default; GetString then uses the calling thread's CurrentUICulture, so the same
        /// accessor can return different languages on different threads.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// Every member is static, so callers need no instance.
        /// </summary>
        internal Texts() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                // The manager is created on first need rather than when the type loads, and the
                // null test keeps a later read from replacing it.
                if (object.ReferenceEquals(resourceMan, null)) {
                    // The base name must equal the embedded resource's name without its extension;
                    // the manager adds culture names to it when it searches satellite assemblies,
                    // and a mismatch makes lookups throw MissingManifestResourceException.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DSteelConnB2CEP.Resources.Strings.Texts", typeof(Texts).Assembly);
                    resourceMan = temp;
                }
                // Later reads return this same manager; changing Culture does not rebuild it.
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                // Returns the override exactly as set, null included, not the culture GetString
                // ends up using.
                return resourceCulture;
            }
            set {
                // The field is static, so a new value applies to every later lookup of this class
                // on all threads.
                resourceCulture = value;
            }
        }
        
        /// <summary>
        /// Each accessor is a single GetString call: when the chosen culture lacks the entry, the
        /// manager falls back through its parent cultures to the neutral resources, and if none
        /// holds the name it returns null instead of throwing.
        /// </summary>
        internal static string BeamMaterialNotSteel() {
            return ResourceManager.GetString("BeamMaterialNotSteel", resourceCulture);
        }
        
        /// <summary>
        /// Up to TooManyMembers each key equals its method's name, so renaming an entry in the
        /// resources needs the string in the matching call changed too.
        /// </summary>
        internal static string BeamNotFound() {
            return ResourceManager.GetString("BeamNotFound", resourceCulture);
        }
        
        internal static string BeamNotSteel() {
            return ResourceManager.GetString("BeamNotSteel", resourceCulture);
        }
        
        internal static string ColumnMaterialNotSteel() {
            return ResourceManager.GetString("ColumnMaterialNotSteel", resourceCulture);
        }
        
        internal static string ColumnNotFound() {
            return ResourceManager.GetString("ColumnNotFound", resourceCulture);
        }
        
        internal static string ColumnNotSteel() {
            return ResourceManager.GetString("ColumnNotSteel", resourceCulture);
        }
        
        internal static string ConnectedMemberNotFound() {
            return ResourceManager.GetString("ConnectedMemberNotFound", resourceCulture);
        }
        
        internal static string ConnectionCreationFailed() {
            return ResourceManager.GetString("ConnectionCreationFailed", resourceCulture);
        }
        
        internal static string ConnectionFamilyPrefix() {
            return ResourceManager.GetString("ConnectionFamilyPrefix", resourceCulture);
        }
        
        internal static string ConnectionTypeName() {
            return ResourceManager.GetString("ConnectionTypeName", resourceCulture);
        }
        
        internal static string ExtendColumnQuestion() {
            return ResourceManager.GetString("ExtendColumnQuestion", resourceCulture);
        }
        
        internal static string GenerationDescription() {
            return ResourceManager.GetString("GenerationDescription", resourceCulture);
        }
        
        internal static string InvalidBeamPosition() {
            return ResourceManager.GetString("InvalidBeamPosition", resourceCulture);
        }
        
        internal static string InvalidBeamSection() {
            return ResourceManager.GetString("InvalidBeamSection", resourceCulture);
        }
        
        internal static string InvalidColumnPosition() {
            return ResourceManager.GetString("InvalidColumnPosition", resourceCulture);
        }
        
        internal static string InvalidColumnSection() {
            return ResourceManager.GetString("InvalidColumnSection", resourceCulture);
        }
        
        internal static string MembersNotConnected() {
            return ResourceManager.GetString("MembersNotConnected", resourceCulture);
        }
        
        internal static string ModuleDescription() {
            return ResourceManager.GetString("ModuleDescription", resourceCulture);
        }
        
        internal static string MoreConnectionsSelected() {
            return ResourceManager.GetString("MoreConnectionsSelected", resourceCulture);
        }
        
        internal static string TooFewMembers() {
            return ResourceManager.GetString("TooFewMembers", resourceCulture);
        }
        
        internal static string TooManyMembers() {
            return ResourceManager.GetString("TooManyMembers", resourceCulture);
        }
        
        /// <summary>
        /// From here to the end the keys no longer match the method names, so the entry to edit for
        /// a given text is the one named in its GetString call.
        /// </summary>
        internal static string BoltsTitle() {
            return ResourceManager.GetString("am0GlENdl", resourceCulture);
        }
        
        internal static string StiffenersTitle() {
            return ResourceManager.GetString("B3NK34UuF", resourceCulture);
        }
        
        internal static string GeneralTitle() {
            return ResourceManager.GetString("EcfyQvhDR", resourceCulture);
        }
        
        internal static string BracketsTitle() {
            return ResourceManager.GetString("fa", resourceCulture);
        }
        
        /// <summary>
        /// Caption and text are read as two separate entries, so a caller that needs both makes two
        /// lookups.
        /// </summary>
        internal static string RunQuestionCaption() {
            return ResourceManager.GetString("fc", resourceCulture);
        }
        
        internal static string RunQuestionText() {
            return ResourceManager.GetString("KDLj41TK7", resourceCulture);
        }
        
        internal static string LoadedDataNotFitting() {
            return ResourceManager.GetString("M3nvQvDLy3", resourceCulture);
        }
        
        internal static string CodeParametersTitle() {
            return ResourceManager.GetString("Me9ZR028v", resourceCulture);
        }
        
        internal static string WeldsTitle() {
            return ResourceManager.GetString("N1oeG5kAd", resourceCulture);
        }
        
        internal static string PlatesTitle() {
            return ResourceManager.GetString("nV57yO6wv", resourceCulture);
        }
        
        internal static string ModuleCaption() {
            return ResourceManager.GetString("OEHvmTk1pT", resourceCulture);
        }
        
        internal static string BeamToContinuousColumnFormTitle() {
            return ResourceManager.GetString("QPivTlHa13", resourceCulture);
        }
        
        internal static string VersionInfo() {
            return ResourceManager.GetString("RkIvOYNyvs", resourceCulture);
        }
        
        /// <summary>
        /// Returns the string with no formatting applied; any fill-in of values is left to the
        /// caller.
        /// </summary>
        internal static string BeamToColumnFormTitle() {
            return ResourceManager.GetString("Z4uvWc6Y2j", resourceCulture);
        }
    }
}
