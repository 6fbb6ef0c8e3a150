/*
 * Serves embedded bitmaps through static accessors. Each accessor asks one shared ResourceManager
 * for the object stored under a fixed string key and casts the result to Bitmap. The
 * ResourceManager property builds that manager on its first use and reuses it afterwards, so no
 * setup call is needed before any image is read. Every lookup passes the static resourceCulture;
 * while it is null the manager resolves against the calling thread's current UI culture, and
 * assigning Culture changes the culture for all later lookups. A key absent from the resources
 * yields null, which the cast passes through as a null Bitmap, while an entry of another type
 * makes the cast throw InvalidCastException.
 */
namespace REX.DSteelConnB2CEP.Properties
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Globalization;
    using System.Resources;
    
    /// <summary>
    /// DebuggerNonUserCode makes the debugger treat every member here as non-user code, so stepping
    /// passes over these accessors when only user code is being debugged.
    /// </summary>
    [DebuggerNonUserCode, GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    internal class Resources
    {
        /// <summary>
        /// Shared by every accessor; it stays null until the ResourceManager getter first runs, and
        /// no member of this class ever sets it back, so the base name chosen there holds for the
        /// rest of the process.
        /// </summary>
        private static System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Passed to every GetObject call; while it stays null, the manager uses the current UI
        /// culture of the calling thread at the moment of each lookup.
        /// </summary>
        private static System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// Instances hold no state because every member is static; the internal constructor keeps
        /// creation inside this assembly.
        /// </summary>
        internal Resources()
        {
        }
        
        /// <summary>
        /// EditorBrowsable Advanced hides this member from code completion in editors that apply
        /// the advanced filter; it stays callable.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // Lazy creation: the first caller, whether it uses this property directly or goes
                // through any bitmap accessor, builds the manager, and later calls go straight to
                // the return.
                if (object.ReferenceEquals(resourceMan, null))
                {
                    // The base name must equal the manifest name of the embedded .resources file;
                    // if the two differ, the first GetObject call throws
                    // MissingManifestResourceException instead of returning images.
                    // typeof(Resources).Assembly ties the lookup to the assembly that holds this
                    // class, and satellite assemblies are searched relative to it.
                    System.Resources.ResourceManager temp = new System.Resources.ResourceManager("REX.DSteelConnB2CEP.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        /// Reads and writes the culture that every bitmap accessor passes to GetObject, so a single
        /// assignment here redirects all of them.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                // Because the field is static, a new value applies to the next lookup on any
                // thread; assigning null brings back lookup by the current UI culture.
                resourceCulture = value;
            }
        }
        
        /// <summary>
        /// Reads key BMP_BC_geom_bolted; if no resource set at all exists under the base name,
        /// GetObject throws MissingManifestResourceException before the cast runs.
        /// </summary>
        internal static Bitmap BcGeomBolted()
        {
            object obj = ResourceManager.GetObject("BMP_BC_geom_bolted", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Key BMP_BC_geom_welded; a misspelt key makes GetObject return null rather than throw, so
        /// the error only shows when the null image is used.
        /// </summary>
        internal static Bitmap BcGeomWelded()
        {
            object obj = ResourceManager.GetObject("BMP_BC_geom_welded", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Keys in this run follow BMP_BC_up_X_low_Y; here X and Y are both bracket, and each part
        /// must match the stored key exactly because IgnoreCase stays at its default of false.
        /// </summary>
        internal static Bitmap BcUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none; when this key is missing the manager returns null and does not try
        /// any neighbouring key.
        /// </summary>
        internal static Bitmap BcUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff; with Culture null, the entry comes from the satellite for the
        /// current UI culture if that satellite has it, and from the neutral resources otherwise.
        /// </summary>
        internal static Bitmap BcUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, the mirror of BcUpBracketLowNone; the two parts are positional, so
        /// each ordering is its own key.
        /// </summary>
        internal static Bitmap BcUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Key ends in none_low_none with no digit, so it is a different entry from the one
        /// BcUpNoneLowNone1 reads.
        /// </summary>
        internal static Bitmap BcUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The trailing 1 is part of the key BMP_BC_up_none_low_none1; without it this accessor
        /// would return BcUpNoneLowNone's image.
        /// </summary>
        internal static Bitmap BcUpNoneLowNone1()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_none_low_none1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff; if the entry under this key is not a Bitmap, the cast throws
        /// InvalidCastException.
        /// </summary>
        internal static Bitmap BcUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket; swapping the parts would select the key read by
        /// BcUpBracketLowStiff instead.
        /// </summary>
        internal static Bitmap BcUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low none, without the digit suffix that the next accessor's key carries.
        /// </summary>
        internal static Bitmap BcUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The suffix 1 keeps BMP_BC_up_stiff_low_none1 apart from BMP_BC_up_stiff_low_none; both
        /// entries exist side by side.
        /// </summary>
        internal static Bitmap BcUpStiffLowNone1()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_stiff_low_none1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Fills the last cell of the three-by-three BMP_BC_up grid, in which bracket, none and
        /// stiff each appear as up part and as low part.
        /// </summary>
        internal static Bitmap BcUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_BC_web_ keys take one suffix (no, plate, or a stiff_diag_ word) instead of an up and
        /// low pair; this one is no.
        /// </summary>
        internal static Bitmap BcWebNo()
        {
            object obj = ResourceManager.GetObject("BMP_BC_web_no", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Suffix plate; under a culture whose satellite lacks this key, the lookup falls back to
        /// the neutral entry instead of returning null.
        /// </summary>
        internal static Bitmap BcWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_BC_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_double is the first of three stiff_diag_ keys that differ only in their last
        /// word.
        /// </summary>
        internal static Bitmap BcWebStiffDiagDouble()
        {
            object obj = ResourceManager.GetObject("BMP_BC_web_stiff_diag_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_left; the key keeps the accessor's word order, minus the BMP_ prefix, in
        /// lower case after BC.
        /// </summary>
        internal static Bitmap BcWebStiffDiagLeft()
        {
            object obj = ResourceManager.GetObject("BMP_BC_web_stiff_diag_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_right completes the five BMP_BC_web_ keys: no, plate, and the three
        /// stiff_diag_ words.
        /// </summary>
        internal static Bitmap BcWebStiffDiagRight()
        {
            object obj = ResourceManager.GetObject("BMP_BC_web_stiff_diag_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The nine-cell up/low grid repeats under BMP_BC_welded_, with welded placed directly
        /// after BC; this is the bracket/bracket cell.
        /// </summary>
        internal static Bitmap BcWeldedUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The bracket/none cell; unlike the BMP_BC_up grid, this welded grid has no key with a
        /// digit suffix.
        /// </summary>
        internal static Bitmap BcWeldedUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The bracket/stiff cell; a failed lookup hands callers a null Bitmap.
        /// </summary>
        internal static Bitmap BcWeldedUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/bracket cell; welded comes right after BMP_BC_ and before up, and the key only
        /// matches in that order.
        /// </summary>
        internal static Bitmap BcWeldedUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/none cell; resourceCulture is read at call time, so a Culture change made since
        /// an earlier call takes effect here.
        /// </summary>
        internal static Bitmap BcWeldedUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/stiff cell; everything after BMP_BC_ is lower case, and a mixed-case request
        /// would not match.
        /// </summary>
        internal static Bitmap BcWeldedUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/bracket cell; reversing the parts gives the key that BcWeldedUpBracketLowStiff
        /// reads.
        /// </summary>
        internal static Bitmap BcWeldedUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/none cell; no ...none1 variant exists under this prefix, unlike
        /// BMP_BC_up_stiff_low_none1.
        /// </summary>
        internal static Bitmap BcWeldedUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/stiff cell, the last of the nine welded up/low keys.
        /// </summary>
        internal static Bitmap BcWeldedUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The welded web set mirrors the five BMP_BC_web_ keys with welded after BC; this is the
        /// no entry.
        /// </summary>
        internal static Bitmap BcWeldedWebNo()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_web_no", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web plate; if this key is missing the result is null, and the manager never
        /// substitutes BMP_BC_web_plate.
        /// </summary>
        internal static Bitmap BcWeldedWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_double, the first of the welded stiff_diag_ trio.
        /// </summary>
        internal static Bitmap BcWeldedWebStiffDiagDouble()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_web_stiff_diag_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_left; a request spelled with a capital L would miss, because
        /// lookups are case-sensitive by default.
        /// </summary>
        internal static Bitmap BcWeldedWebStiffDiagLeft()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_web_stiff_diag_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_right closes the welded web set of five.
        /// </summary>
        internal static Bitmap BcWeldedWebStiffDiagRight()
        {
            object obj = ResourceManager.GetObject("BMP_BC_welded_web_stiff_diag_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_BracedFrame joins its words in mixed case with no underscore, and it has to be
        /// requested exactly that way.
        /// </summary>
        internal static Bitmap BracedFrame()
        {
            object obj = ResourceManager.GetObject("BMP_BracedFrame", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Bracket_BC_up_ keys carry one up part and no low part; here the part is bracket.
        /// </summary>
        internal static Bitmap BracketBcUpBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_up_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The up part bracket_plate is two words that form one suffix.
        /// </summary>
        internal static Bitmap BracketBcUpBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_up_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part none, in the same single-part scheme.
        /// </summary>
        internal static Bitmap BracketBcUpNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_up_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part plate; a lookup under an unsupported culture still resolves through fallback to
        /// the neutral resources.
        /// </summary>
        internal static Bitmap BracketBcUpPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_up_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part stiff, the last of the five BMP_Bracket_BC_up_ keys: bracket, bracket_plate,
        /// none, plate and stiff.
        /// </summary>
        internal static Bitmap BracketBcUpStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_up_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The welded version of the previous set puts welded right after BC; this is the bracket
        /// part.
        /// </summary>
        internal static Bitmap BracketBcWeldedUpBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_welded_up_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded bracket_plate; the underscore between the two words belongs to the key.
        /// </summary>
        internal static Bitmap BracketBcWeldedUpBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_welded_up_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded none.
        /// </summary>
        internal static Bitmap BracketBcWeldedUpNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_welded_up_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded plate; a missing entry yields null, not an exception.
        /// </summary>
        internal static Bitmap BracketBcWeldedUpPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_welded_up_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded stiff closes the five welded Bracket_BC_up keys.
        /// </summary>
        internal static Bitmap BracketBcWeldedUpStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_BC_welded_up_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_bracket_down starts with a lower-case b, while the BMP_Bracket_ keys around it use a
        /// capital, so the two spellings are unrelated keys.
        /// </summary>
        internal static Bitmap BracketDown()
        {
            object obj = ResourceManager.GetObject("BMP_bracket_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Bracket_low_ keys, without BC, take a single low part; here it is bracket.
        /// </summary>
        internal static Bitmap BracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Low part bracket_plate.
        /// </summary>
        internal static Bitmap BracketLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Low part none; if the stored object is not a Bitmap, the cast throws.
        /// </summary>
        internal static Bitmap BracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Low part plate.
        /// </summary>
        internal static Bitmap BracketLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Low part stiff, the last of the five plain Bracket_low keys.
        /// </summary>
        internal static Bitmap BracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_bracket_up is lower case like BracketDown's key, and it matches none of the
        /// BMP_Bracket_up_ entries below.
        /// </summary>
        internal static Bitmap BracketUp()
        {
            object obj = ResourceManager.GetObject("BMP_bracket_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Bracket_up_ keys take a single up part; here it is bracket.
        /// </summary>
        internal static Bitmap BracketUpBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_up_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part bracket_plate.
        /// </summary>
        internal static Bitmap BracketUpBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_up_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part none.
        /// </summary>
        internal static Bitmap BracketUpNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_up_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part plate; with Culture null, the lookup follows the current UI culture of the
        /// calling thread.
        /// </summary>
        internal static Bitmap BracketUpPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_up_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up part stiff, ending the five plain Bracket_up keys.
        /// </summary>
        internal static Bitmap BracketUpStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_up_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Bracket_welded_low_ keys take one low part; welded comes directly after Bracket.
        /// Here the part is bracket.
        /// </summary>
        internal static Bitmap BracketWeldedLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded low bracket_plate.
        /// </summary>
        internal static Bitmap BracketWeldedLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded low none; an absent key comes back as null.
        /// </summary>
        internal static Bitmap BracketWeldedLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded low plate.
        /// </summary>
        internal static Bitmap BracketWeldedLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded low stiff, the last of the five welded low keys.
        /// </summary>
        internal static Bitmap BracketWeldedLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Bracket_welded_up_ set, mirroring the welded low set; here the part is bracket.
        /// </summary>
        internal static Bitmap BracketWeldedUpBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_up_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded up bracket_plate.
        /// </summary>
        internal static Bitmap BracketWeldedUpBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_up_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded up none.
        /// </summary>
        internal static Bitmap BracketWeldedUpNone()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_up_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded up plate; the lookup follows the current Culture value at call time.
        /// </summary>
        internal static Bitmap BracketWeldedUpPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_up_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded up stiff closes the welded up set.
        /// </summary>
        internal static Bitmap BracketWeldedUpStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Bracket_welded_up_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_ElasticAnalize; the key has to be requested as stored, so changing its spelling only
        /// here would make the lookup return null.
        /// </summary>
        internal static Bitmap ElasticAnalize()
        {
            object obj = ResourceManager.GetObject("BMP_ElasticAnalize", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_ElasticPlasticAnalize uses the same mixed-case, underscore-free scheme as the key
        /// above.
        /// </summary>
        internal static Bitmap ElasticPlasticAnalize()
        {
            object obj = ResourceManager.GetObject("BMP_ElasticPlasticAnalize", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_no_brackets is lower case throughout; Combo_bc_no_brackets further down is a
        /// separate key with a different prefix.
        /// </summary>
        internal static Bitmap NoBrackets()
        {
            object obj = ResourceManager.GetObject("BMP_no_brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The key spells PN90 in capitals where the accessor has Pn90; only the key string takes
        /// part in the lookup.
        /// </summary>
        internal static Bitmap ParamsPn90Omega()
        {
            object obj = ResourceManager.GetObject("BMP_paramsPN90_omega", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_picture_bolts; the symetric and PN90 keys below are separate entries, not culture
        /// variants of this one.
        /// </summary>
        internal static Bitmap PictureBolts()
        {
            object obj = ResourceManager.GetObject("BMP_picture_bolts", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_picture_bolts_symetric has to be requested with exactly this spelling.
        /// </summary>
        internal static Bitmap PictureBoltsSymetric()
        {
            object obj = ResourceManager.GetObject("BMP_picture_bolts_symetric", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_picture_boltsPN90 has no underscore before PN90, unlike the accessor's word
        /// boundary.
        /// </summary>
        internal static Bitmap PictureBoltsPn90()
        {
            object obj = ResourceManager.GetObject("BMP_picture_boltsPN90", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Adds _symetric after boltsPN90; the order of the two suffixes is fixed by the stored
        /// key.
        /// </summary>
        internal static Bitmap PictureBoltsPn90Symetric()
        {
            object obj = ResourceManager.GetObject("BMP_picture_boltsPN90_symetric", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_picture_geom_bolds, requested as stored.
        /// </summary>
        internal static Bitmap PictureGeomBolds()
        {
            object obj = ResourceManager.GetObject("BMP_picture_geom_bolds", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_picture_geom_welds; if this key is missing, the returned Bitmap is null.
        /// </summary>
        internal static Bitmap PictureGeomWelds()
        {
            object obj = ResourceManager.GetObject("BMP_picture_geom_welds", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_PlasticAnalize completes the trio of Analize keys with the two elastic entries.
        /// </summary>
        internal static Bitmap PlasticAnalize()
        {
            object obj = ResourceManager.GetObject("BMP_PlasticAnalize", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Plate_BC_ keys pair an up part and a low part, each taken from bracket,
        /// bracket_plate, none, plate, stiff and stiff_plate; this is bracket/bracket.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low bracket_plate; plate belongs to the low side because it follows
        /// low_bracket.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff_plate; the two-word low part ends the key.
        /// </summary>
        internal static Bitmap PlateBcUpBracketLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low bracket; here plate precedes _low_, so it belongs to the up side,
        /// which makes this a different key from BracketLowBracketPlate's.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// bracket_plate on both sides.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low none.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low stiff.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low stiff_plate, the longest key in this grid.
        /// </summary>
        internal static Bitmap PlateBcUpBracketPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_bracket_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none; no ...none1 variant exists under the Plate_BC_ prefix.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff_plate; the up none row covers all six low parts.
        /// </summary>
        internal static Bitmap PlateBcUpNoneLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_none_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low bracket.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low bracket_plate, without a digit.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The same parts as above plus a trailing 1, which makes it a separate entry; removing the
        /// digit would return PlateBcUpPlateLowBracketPlate's image.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowBracketPlate1()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_bracket_plate1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low none.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low stiff_plate; this row has no plain low stiff key, so asking for one would
        /// return null.
        /// </summary>
        internal static Bitmap PlateBcUpPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low none.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low stiff.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low stiff_plate.
        /// </summary>
        internal static Bitmap PlateBcUpStiffLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low bracket; plate sits before _low_, so this is not the
        /// stiff/bracket_plate key.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low none.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low plate.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low stiff.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low stiff_plate, the last cell of the Plate_BC_ grid.
        /// </summary>
        internal static Bitmap PlateBcUpStiffPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_BC_up_stiff_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Plate_up_ keys repeat the up/low grid without BC; here both parts are bracket, and
        /// the key differs from PlateBcUpBracketLowBracket's only by the missing BC_.
        /// </summary>
        internal static Bitmap PlateUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateUpBracketLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none.
        /// </summary>
        internal static Bitmap PlateUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low plate.
        /// </summary>
        internal static Bitmap PlateUpBracketLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff.
        /// </summary>
        internal static Bitmap PlateUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff_plate.
        /// </summary>
        internal static Bitmap PlateUpBracketLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low bracket.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low none.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low plate.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low stiff.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket_plate, low stiff_plate.
        /// </summary>
        internal static Bitmap PlateUpBracketPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_bracket_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket.
        /// </summary>
        internal static Bitmap PlateUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateUpNoneLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none.
        /// </summary>
        internal static Bitmap PlateUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low plate.
        /// </summary>
        internal static Bitmap PlateUpNoneLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff.
        /// </summary>
        internal static Bitmap PlateUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff_plate.
        /// </summary>
        internal static Bitmap PlateUpNoneLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_none_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low bracket.
        /// </summary>
        internal static Bitmap PlateUpPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low bracket_plate; unlike the BC grid, no key with a trailing 1 exists here.
        /// </summary>
        internal static Bitmap PlateUpPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low none.
        /// </summary>
        internal static Bitmap PlateUpPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low plate.
        /// </summary>
        internal static Bitmap PlateUpPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up plate, low stiff_plate; as in the BC grid, this row has no plain low stiff key.
        /// </summary>
        internal static Bitmap PlateUpPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket.
        /// </summary>
        internal static Bitmap PlateUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateUpStiffLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low none.
        /// </summary>
        internal static Bitmap PlateUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low plate.
        /// </summary>
        internal static Bitmap PlateUpStiffLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low stiff.
        /// </summary>
        internal static Bitmap PlateUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low stiff_plate.
        /// </summary>
        internal static Bitmap PlateUpStiffLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low bracket.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low bracket_plate.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowBracketPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_bracket_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low none.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low plate.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low stiff.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff_plate, low stiff_plate, the last cell of the Plate_up grid.
        /// </summary>
        internal static Bitmap PlateUpStiffPlateLowStiffPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Plate_up_stiff_plate_low_stiff_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Key BMP_Proba; like every accessor here, it returns null if the key is not in the
        /// resources.
        /// </summary>
        internal static Bitmap Proba()
        {
            object obj = ResourceManager.GetObject("BMP_Proba", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The key spells AA in capitals where the accessor has Aa; only the key string decides the
        /// match.
        /// </summary>
        internal static Bitmap SectionAa()
        {
            object obj = ResourceManager.GetObject("BMP_section_AA", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Stiff_Double_Plate_web_view_up_low capitalises Stiff, Double and Plate, and the
        /// request has to keep that casing.
        /// </summary>
        internal static Bitmap StiffDoublePlateWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_Double_Plate_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The same key with _no_stiff appended, stored as a separate entry.
        /// </summary>
        internal static Bitmap StiffDoublePlateWebViewUpLowNoStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_Double_Plate_web_view_up_low_no_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Uses One in place of Double, with the same capitalisation rules.
        /// </summary>
        internal static Bitmap StiffOnePlateWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_One_Plate_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The One variant with _no_stiff appended.
        /// </summary>
        internal static Bitmap StiffOnePlateWebViewUpLowNoStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_One_Plate_web_view_up_low_no_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Stiff_up_X_low_Y keys, optionally followed by a web_ suffix; this is the plain
        /// bracket/bracket key.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Appends web_double to the bracket/bracket key.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The web_hor suffix on its own.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_hor_double; hor and double are separate words in the key.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_hor_left.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_hor_plate.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_hor_right, the last of the four web_hor_ extensions.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_left, without hor.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_plate, without hor.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_right completes the nine web suffixes on the bracket/bracket key: double, hor,
        /// hor_double, hor_left, hor_plate, hor_right, left, plate and right.
        /// </summary>
        internal static Bitmap StiffUpBracketLowBracketWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_bracket_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Plain key for up bracket, low none.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_double.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_hor.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_hor_double.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_hor_left.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_hor_plate.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_hor_right.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_left.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_plate.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low none, web_right, the last web suffix for this pair.
        /// </summary>
        internal static Bitmap StiffUpBracketLowNoneWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_none_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up bracket, low stiff; no web_ variants of this pair appear among the Stiff_ keys.
        /// </summary>
        internal static Bitmap StiffUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Plain key for up none, low bracket.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_double.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_hor.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_hor_double.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_hor_left.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_hor_plate.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_hor_right.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_left.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_plate.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low bracket, web_right.
        /// </summary>
        internal static Bitmap StiffUpNoneLowBracketWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_bracket_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Plain key for up none, low none, with no digit or web suffix.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_double.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_hor.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_hor_double.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_hor_left.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_hor_plate.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_hor_right.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_left.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_plate.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low none, web_right.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNoneWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The trailing 1 makes BMP_Stiff_up_none_low_none1 a separate entry from the plain
        /// none/none key.
        /// </summary>
        internal static Bitmap StiffUpNoneLowNone1()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_none1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up none, low stiff.
        /// </summary>
        internal static Bitmap StiffUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low bracket.
        /// </summary>
        internal static Bitmap StiffUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low none.
        /// </summary>
        internal static Bitmap StiffUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up stiff, low stiff, the last up/low pair under BMP_Stiff_.
        /// </summary>
        internal static Bitmap StiffUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Stiff_vertical_ keys name one side and sometimes a view; this one is low_bracket
        /// without a view suffix.
        /// </summary>
        internal static Bitmap StiffVerticalLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_vertical_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The same low_bracket key with _view_low appended.
        /// </summary>
        internal static Bitmap StiffVerticalLowBracketViewLow()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_vertical_low_bracket_view_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Up side: up_bracket without a view suffix.
        /// </summary>
        internal static Bitmap StiffVerticalUpBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_vertical_up_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// up_bracket with _view_up; the view word matches the side in both of these pairs.
        /// </summary>
        internal static Bitmap StiffVerticalUpBracketViewUp()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_vertical_up_bracket_view_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// view_front follows vertical directly, with no side part.
        /// </summary>
        internal static Bitmap StiffVerticalViewFront()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_vertical_view_front", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Stiff_web_view_up_low; unlike the One and Double keys above, it names neither plate
        /// count.
        /// </summary>
        internal static Bitmap StiffWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Stiff_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_StiffDet joins its words in mixed case with no underscore.
        /// </summary>
        internal static Bitmap StiffDet()
        {
            object obj = ResourceManager.GetObject("BMP_StiffDet", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_SwayFrame uses the same joined mixed-case scheme as BMP_BracedFrame.
        /// </summary>
        internal static Bitmap SwayFrame()
        {
            object obj = ResourceManager.GetObject("BMP_SwayFrame", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_vstiff_down is lower case throughout; a request for Vstiff would not match.
        /// </summary>
        internal static Bitmap VstiffDown()
        {
            object obj = ResourceManager.GetObject("BMP_vstiff_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_vstiff_up, the companion of the down key.
        /// </summary>
        internal static Bitmap VstiffUp()
        {
            object obj = ResourceManager.GetObject("BMP_vstiff_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_web_no: the web keys without any BC or welded prefix, here with suffix no.
        /// </summary>
        internal static Bitmap WebNo()
        {
            object obj = ResourceManager.GetObject("BMP_web_no", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_web_plate; if this lookup fails, it does not fall back to BMP_BC_web_plate.
        /// </summary>
        internal static Bitmap WebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_stiff_diag_double.
        /// </summary>
        internal static Bitmap WebStiffDiagDouble()
        {
            object obj = ResourceManager.GetObject("BMP_web_stiff_diag_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_stiff_diag_left.
        /// </summary>
        internal static Bitmap WebStiffDiagLeft()
        {
            object obj = ResourceManager.GetObject("BMP_web_stiff_diag_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// web_stiff_diag_right closes this five-key web set.
        /// </summary>
        internal static Bitmap WebStiffDiagRight()
        {
            object obj = ResourceManager.GetObject("BMP_web_stiff_diag_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welded_Stiff_ keys put a lower-case welded before a capital Stiff; this is the
        /// bracket/bracket cell of a nine-cell up/low grid.
        /// </summary>
        internal static Bitmap WeldedStiffUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The bracket/none cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The bracket/stiff cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/bracket cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/none cell; unlike BMP_Stiff_, this prefix has no key with a trailing 1.
        /// </summary>
        internal static Bitmap WeldedStiffUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The none/stiff cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/bracket cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/none cell.
        /// </summary>
        internal static Bitmap WeldedStiffUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The stiff/stiff cell, the last of the welded Stiff grid.
        /// </summary>
        internal static Bitmap WeldedStiffUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welded_Stiff_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welded_vstiff_down; welded comes before vstiff, with both in lower case.
        /// </summary>
        internal static Bitmap WeldedVstiffDown()
        {
            object obj = ResourceManager.GetObject("BMP_welded_vstiff_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welded_vstiff_up.
        /// </summary>
        internal static Bitmap WeldedVstiffUp()
        {
            object obj = ResourceManager.GetObject("BMP_welded_vstiff_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welded_web_no, without BC, so it is not the key that BcWeldedWebNo reads.
        /// </summary>
        internal static Bitmap WeldedWebNo()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_no", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The trailing 1 selects a separate entry; the same plain/1 pairing continues through the
        /// welded web keys below.
        /// </summary>
        internal static Bitmap WeldedWebNo1()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_no1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web plate, without a digit.
        /// </summary>
        internal static Bitmap WeldedWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web plate with the digit suffix.
        /// </summary>
        internal static Bitmap WeldedWebPlate1()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_plate1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_double.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagDouble()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_double with a trailing 1.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagDouble1()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_double1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_left.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagLeft()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_left with a trailing 1.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagLeft1()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_left1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welded web stiff_diag_right.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagRight()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// stiff_diag_right with a trailing 1, ending the five plain and five digit-suffixed welded
        /// web keys.
        /// </summary>
        internal static Bitmap WeldedWebStiffDiagRight1()
        {
            object obj = ResourceManager.GetObject("BMP_welded_web_stiff_diag_right1", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Welds_Double_Plate_web_view_up_low starts with a capital W in Welds, unlike the
        /// lower-case BMP_welds_th_ keys below.
        /// </summary>
        internal static Bitmap WeldsDoublePlateWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_Double_Plate_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Appends _no_stiff to the Double key.
        /// </summary>
        internal static Bitmap WeldsDoublePlateWebViewUpLowNoStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_Double_Plate_web_view_up_low_no_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Uses One in place of Double.
        /// </summary>
        internal static Bitmap WeldsOnePlateWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_One_Plate_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The One key with _no_stiff appended.
        /// </summary>
        internal static Bitmap WeldsOnePlateWebViewUpLowNoStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_One_Plate_web_view_up_low_no_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Welds_Stiff_web_view_up_low names no plate count, like StiffWebViewUpLow's key.
        /// </summary>
        internal static Bitmap WeldsStiffWebViewUpLow()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_Stiff_web_view_up_low", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welds_th_ keys, lower case, form a nine-cell up/low grid; this is bracket/bracket.
        /// </summary>
        internal static Bitmap WeldsThUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th bracket/none.
        /// </summary>
        internal static Bitmap WeldsThUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th bracket/stiff.
        /// </summary>
        internal static Bitmap WeldsThUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th none/bracket.
        /// </summary>
        internal static Bitmap WeldsThUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th none/none.
        /// </summary>
        internal static Bitmap WeldsThUpNoneLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_none_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th none/stiff.
        /// </summary>
        internal static Bitmap WeldsThUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th stiff/bracket.
        /// </summary>
        internal static Bitmap WeldsThUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th stiff/none.
        /// </summary>
        internal static Bitmap WeldsThUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_th stiff/stiff, the last cell of this grid.
        /// </summary>
        internal static Bitmap WeldsThUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_th_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_Welds_up_ keys, with a capital W, mirror the Stiff_ scheme of an up/low pair plus
        /// optional web_ suffixes; this is the plain bracket/bracket key.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_double.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_hor.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_hor_double.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_hor_left.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_hor_plate.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_hor_right.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_left.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_plate.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/bracket, web_right.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowBracketWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_bracket_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Plain Welds key for up bracket, low none.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_double.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_hor.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_hor_double.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_hor_left.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_hor_plate.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_hor_right.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_left.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_plate.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/none, web_right.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowNoneWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_none_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds bracket/stiff, with no web variants.
        /// </summary>
        internal static Bitmap WeldsUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Plain Welds key for up none, low bracket.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_double.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_hor.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_hor_double.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_hor_left.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_hor_plate.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_hor_right.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_left.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_plate.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/bracket, web_right.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowBracketWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_bracket_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none with web_double; this class has no accessor for a plain Welds none/none
        /// key, so the web forms are the only ones it reads.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_hor.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebHor()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_hor", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_hor_double.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebHorDouble()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_hor_double", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_hor_left.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebHorLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_hor_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_hor_plate.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebHorPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_hor_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_hor_right.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebHorRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_hor_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_left.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebLeft()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_left", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_plate.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebPlate()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/none, web_right.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowNoneWebRight()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_none_web_right", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds none/stiff.
        /// </summary>
        internal static Bitmap WeldsUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds stiff/bracket.
        /// </summary>
        internal static Bitmap WeldsUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds stiff/none.
        /// </summary>
        internal static Bitmap WeldsUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Welds stiff/stiff, the last of the BMP_Welds_up_ keys.
        /// </summary>
        internal static Bitmap WeldsUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_Welds_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// BMP_welds_welded_th_ repeats the welds_th grid with welded inserted; this is
        /// bracket/bracket.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpBracketLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_bracket_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th bracket/none.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpBracketLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_bracket_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th bracket/stiff.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpBracketLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_bracket_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th none/bracket; this class reads no none/none cell under this prefix, so
        /// it reads eight cells.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpNoneLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_none_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th none/stiff.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpNoneLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_none_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th stiff/bracket.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpStiffLowBracket()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_stiff_low_bracket", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th stiff/none.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpStiffLowNone()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_stiff_low_none", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// welds_welded_th stiff/stiff.
        /// </summary>
        internal static Bitmap WeldsWeldedThUpStiffLowStiff()
        {
            object obj = ResourceManager.GetObject("BMP_welds_welded_th_up_stiff_low_stiff", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// The Combo_ keys drop the BMP_ prefix, so renaming them to the BMP_ pattern here would
        /// miss the stored entries; this is Combo_bc_bracket_down.
        /// </summary>
        internal static Bitmap ComboBcBracketDown()
        {
            object obj = ResourceManager.GetObject("Combo_bc_bracket_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_bracket_up.
        /// </summary>
        internal static Bitmap ComboBcBracketUp()
        {
            object obj = ResourceManager.GetObject("Combo_bc_bracket_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_no_brackets, distinct from BMP_no_brackets.
        /// </summary>
        internal static Bitmap ComboBcNoBrackets()
        {
            object obj = ResourceManager.GetObject("Combo_bc_no_brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_stiff_down.
        /// </summary>
        internal static Bitmap ComboBcStiffDown()
        {
            object obj = ResourceManager.GetObject("Combo_bc_stiff_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_stiff_up, the last of the five Combo_bc_ keys.
        /// </summary>
        internal static Bitmap ComboBcStiffUp()
        {
            object obj = ResourceManager.GetObject("Combo_bc_stiff_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_welded_ inserts welded after bc; this is bracket_down.
        /// </summary>
        internal static Bitmap ComboBcWeldedBracketDown()
        {
            object obj = ResourceManager.GetObject("Combo_bc_welded_bracket_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_welded_bracket_up.
        /// </summary>
        internal static Bitmap ComboBcWeldedBracketUp()
        {
            object obj = ResourceManager.GetObject("Combo_bc_welded_bracket_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_welded_no_brackets.
        /// </summary>
        internal static Bitmap ComboBcWeldedNoBrackets()
        {
            object obj = ResourceManager.GetObject("Combo_bc_welded_no_brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_welded_stiff_down.
        /// </summary>
        internal static Bitmap ComboBcWeldedStiffDown()
        {
            object obj = ResourceManager.GetObject("Combo_bc_welded_stiff_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_bc_welded_stiff_up.
        /// </summary>
        internal static Bitmap ComboBcWeldedStiffUp()
        {
            object obj = ResourceManager.GetObject("Combo_bc_welded_stiff_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_welded_ keys have no bc part; this is bracket_down.
        /// </summary>
        internal static Bitmap ComboWeldedBracketDown()
        {
            object obj = ResourceManager.GetObject("Combo_welded_bracket_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_welded_bracket_up.
        /// </summary>
        internal static Bitmap ComboWeldedBracketUp()
        {
            object obj = ResourceManager.GetObject("Combo_welded_bracket_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_welded_no_brackets.
        /// </summary>
        internal static Bitmap ComboWeldedNoBrackets()
        {
            object obj = ResourceManager.GetObject("Combo_welded_no_brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_welded_stiff_down.
        /// </summary>
        internal static Bitmap ComboWeldedStiffDown()
        {
            object obj = ResourceManager.GetObject("Combo_welded_stiff_down", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// Combo_welded_stiff_up; the three Combo_ families share the same five endings.
        /// </summary>
        internal static Bitmap ComboWeldedStiffUp()
        {
            object obj = ResourceManager.GetObject("Combo_welded_stiff_up", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_ keys capitalise each word after the prefix; this is List_BC_Bolts.
        /// </summary>
        internal static Bitmap ListBcBolts()
        {
            object obj = ResourceManager.GetObject("List_BC_Bolts", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_Brackets.
        /// </summary>
        internal static Bitmap ListBcBrackets()
        {
            object obj = ResourceManager.GetObject("List_BC_Brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_CodeParams joins two words in mixed case.
        /// </summary>
        internal static Bitmap ListBcCodeParams()
        {
            object obj = ResourceManager.GetObject("List_BC_CodeParams", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_Geom.
        /// </summary>
        internal static Bitmap ListBcGeom()
        {
            object obj = ResourceManager.GetObject("List_BC_Geom", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_Plate.
        /// </summary>
        internal static Bitmap ListBcPlate()
        {
            object obj = ResourceManager.GetObject("List_BC_Plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_StiffDet.
        /// </summary>
        internal static Bitmap ListBcStiffDet()
        {
            object obj = ResourceManager.GetObject("List_BC_StiffDet", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_Stiffs.
        /// </summary>
        internal static Bitmap ListBcStiffs()
        {
            object obj = ResourceManager.GetObject("List_BC_Stiffs", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_BC_Welds, the last of the eight List_BC_ keys.
        /// </summary>
        internal static Bitmap ListBcWelds()
        {
            object obj = ResourceManager.GetObject("List_BC_Welds", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_ keys without BC repeat the same eight endings; this is List_Bolts.
        /// </summary>
        internal static Bitmap ListBolts()
        {
            object obj = ResourceManager.GetObject("List_Bolts", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_Brackets.
        /// </summary>
        internal static Bitmap ListBrackets()
        {
            object obj = ResourceManager.GetObject("List_Brackets", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_CodeParams.
        /// </summary>
        internal static Bitmap ListCodeParams()
        {
            object obj = ResourceManager.GetObject("List_CodeParams", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_Geom.
        /// </summary>
        internal static Bitmap ListGeom()
        {
            object obj = ResourceManager.GetObject("List_Geom", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_Plate.
        /// </summary>
        internal static Bitmap ListPlate()
        {
            object obj = ResourceManager.GetObject("List_Plate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_StiffDet.
        /// </summary>
        internal static Bitmap ListStiffDet()
        {
            object obj = ResourceManager.GetObject("List_StiffDet", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_Stiffs.
        /// </summary>
        internal static Bitmap ListStiffs()
        {
            object obj = ResourceManager.GetObject("List_Stiffs", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// List_Welds.
        /// </summary>
        internal static Bitmap ListWelds()
        {
            object obj = ResourceManager.GetObject("List_Welds", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_ keys put the prefix in capitals and the rest in lower case; this is
        /// TOOLBAR_calculate.
        /// </summary>
        internal static Bitmap ToolbarCalculate()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_calculate", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_close.
        /// </summary>
        internal static Bitmap ToolbarClose()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_close", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_help.
        /// </summary>
        internal static Bitmap ToolbarHelp()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_help", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_info.
        /// </summary>
        internal static Bitmap ToolbarInfo()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_info", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_open.
        /// </summary>
        internal static Bitmap ToolbarOpen()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_open", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_print.
        /// </summary>
        internal static Bitmap ToolbarPrint()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_print", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_save; TOOLBAR_save_as below is a separate key.
        /// </summary>
        internal static Bitmap ToolbarSave()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_save", resourceCulture);
            return ((Bitmap)(obj));
        }
        
        /// <summary>
        /// TOOLBAR_save_as; like every accessor here, it returns null when the key is absent and
        /// throws InvalidCastException when the entry is not a Bitmap.
        /// </summary>
        internal static Bitmap ToolbarSaveAs()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_save_as", resourceCulture);
            return ((Bitmap)(obj));
        }
    }
}
