/*
 * Loads reinforcement preferences into static fields and serves them through read-only getters.
 * The values come from the host's job settings, its preference data, style iterators and the
 * active document's variables. RbcrPref.Initialize runs the loaders in a fixed order: Units,
 * UnitsPrec, Norm, Display, then Style, and stops at the first one that returns false. Display
 * reads Norm.Design and Units.Work, and every Style loader converts sizes through Units, so both
 * depend on the earlier steps. Until a loader has run, its getters return the field defaults, or 0
 * and false for the distribution arrays. Most style size getters multiply the stored value by the
 * current view scale on every call, while norm covers and the dimension-variable sizes come back
 * unscaled.
 */
using System;

using System.Runtime.CompilerServices;
using System.Collections.Generic;

using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Provides access to user preferences.
    /// </summary>
    public static partial class RbcrPref
    {
        /// <summary>
        /// Preferences Initialize(1).
        /// </summary>
        public static bool Initialize()
        {
            // Preferences Initialize.
            if (!Units.Initialize()) { return false; }
            // Reached only when Units.Initialize succeeded. Precision loading reads the same
            // job-settings unit attributes as Units but does not depend on any Units field.
            if (!UnitsPrec.Initialize()) { return false; }

            // Norm must load before Display, because Display.Initialize derives the pulled-bar and
            // formwork flags from Norm.Design.
            if (!Norm.Initialize()) { return false; }
            // Display also comes after Units, because its line type scale switches on Units.Work.
            if (!Display.Initialize()) { return false; }
            // Style goes last because each of its loaders converts sizes with PrefUnits, which
            // reads Units. If Style fails, the earlier groups stay loaded while the method still
            // reports false.
            if (!Style.Initialize()) { return false; }

            // True only when all five loaders succeeded in turn.
            return true;
        }

        /// <summary>
        /// Get scaled to view value.
        /// </summary>
        /// <param name="a">external dimension.</param>
        /// <returns>real dimension.</returns>
        private static double PrefDimension(double a)
        {
            // The single-argument form passes false and so multiplies by 1.0, returning the value
            // as stored; for example, a cover of 25 stays 25.
            return PrefDimension(a, false);
        }

        /// <summary>
        /// Get scaled to view value.
        /// </summary>
        /// <param name="a">external dimension.</param>
        /// <param name="b">is scaled value.</param>
        /// <returns>real dimension.</returns>
        private static double PrefDimension(double a, bool b)
        {
            // With b true the value is multiplied by Display.Scale(), which is recomputed on every
            // call from the working viewport. For example, size 2.5 at viewport scale 0.02 gives
            // 2.5 * 50 = 125. When Scale() reports 0 for an error, every scaled size is 0 as well.
            return ((b) ? Display.Scale() : 1.0) * a;
        }

        #region Display.

        /// <summary>
        /// Display.
        /// </summary>
        public static class Display
        {
            #region Constants.

            /// <summary>
            /// Scale divider.
            /// </summary>
            private const double ScaleDivider = 20d;

            #endregion

            #region Display Data.

            /// <summary>
            /// UI Language code.
            /// </summary>
            private static int LanguageCode = 0; // English uk.

            /// <summary>
            /// Command Line Only.
            /// </summary>
            private static bool CommandLineOnly = false;

            /// <summary>
            /// Auto Update Date Per View.
            /// </summary>
            private static bool TableAutoUpdate = false;

            /// <summary>
            /// Fold BarFlex by diameter.
            /// </summary>
            private static bool FoldByDiam = false;

            /// <summary>
            /// Show Message if Shape ~ Equal.
            /// </summary>
            private static bool EqualBarMsg = true;

            /// <summary>
            /// Pulled Bar Symbol.
            /// </summary>
            private static bool PulledBarSymbol = true;

            /// <summary>
            /// Escape Symbols Table Route.
            /// </summary>
            private static bool TableLocal = true;

            /// <summary>
            /// Line Type Scale.
            /// </summary>
            private static double LineTypeScale = 1.0d;

            /// <summary>
            /// Show Dimensions formwork and anchor.
            /// </summary>
            private static bool DimFormwork = true;

            #endregion

            #region Display Public.

            /// <summary>
            /// UI Language code.
            /// </summary>
            public static int LangCode { get { return LanguageCode; } }

            /// <summary>
            /// Command Line Only.
            /// </summary>
            public static bool isCommandLineOnly { get { return CommandLineOnly; } }

            /// <summary>
            /// Auto Update Date Per View.
            /// </summary>
            public static bool isTableAutoUpdate { get { return TableAutoUpdate; } }

            /// <summary>
            /// Fold BarFlex by diameter.
            /// </summary>
            public static bool isFoldByDiam { get { return FoldByDiam; } }

            /// <summary>
            /// Show Message if Shape ~ Equal.
            /// </summary>
            public static bool isEqualBarMsg { get { return EqualBarMsg; } }

            /// <summary>
            /// Pulled Bar Symbol.
            /// </summary>
            public static bool isPulledBarSymbol { get { return PulledBarSymbol; } }

            /// <summary>
            /// Escape Symbols Table Route.
            /// </summary>
            public static bool isTableLocal { get { return TableLocal; } }

            /// <summary>
            /// Line Type Scale.
            /// </summary>
            public static double LineScale { get { return LineTypeScale; } }

            /// <summary>
            /// Show Dimensions formwork and anchor.
            /// </summary>
            public static bool isDimFormwork { get { return DimFormwork; } }

            #endregion

            #region Get.

            /// <summary>
            /// Get Rebar Diameter for draw.
            /// </summary>
            /// <param name="diam">Real rebar diameter.</param>
            /// <param name="result">Draw diameter.</param>
            /// <returns>true for success; false for error.</returns>
            public static bool GetRealPtDiam(double diam, out double result)
            {
                // result starts as the real diameter, so callers also get this value on the
                // purely-drawn path and after a caught exception.
                result = diam;

                try
                {
                    // Job settings are fetched on each call, so the bar draw options in effect at
                    // the moment of the call decide the result.
                    IRbcrDotJobSettings jobSetting = RbcrSys.Solradex.GetReinforcementJobSettings();

                    // In the purely drawing mode the real diameter is drawn unchanged and no
                    // minimum applies.
                    if (eRBCR_BAR_DRAW_MODE.eRBCR_BAR_DRAW_PURELY == jobSetting.BarOptions.BarDrawMode)
                    {
                        return true;
                    }

                    // Otherwise a diameter strictly under BarDrawUnderFi is replaced by
                    // BarDrawUnderFiValue. For example, with threshold 10 and value 12, a diameter
                    // of 8 draws as 12 while 16 stays 16, and exactly 10 is kept.
                    if (diam < jobSetting.BarOptions.BarDrawUnderFi) result = jobSetting.BarOptions.BarDrawUnderFiValue;

                    return true;
                }
                catch
                {
                    // Any exception here, including one from dereferencing a null job settings
                    // object, records CanNotCalculate in the shared error code and returns false.
                    RbcrError.Code = ERbcrErrorCode.CanNotCalculate;

                    return false;
                }
            }

            #endregion

            #region Initialize.

            /// <summary>
            /// Display Initialize(2).
            /// </summary>
            internal static bool Initialize()
            {
                // Without the host system object nothing can be read, so false is returned and no
                // error code is set.
                if (RbcrSys.Solradex == null) return false;

                try
                {
                    // Preferences are requested for the RBCR application.
                    IRbctDotPreferencesData Pref = RbcrSys.Solradex.GetPreferencesData(eRBCT_APPLICATION.eRBCT_APP_RBCR);
                                        
                    // A null preference object records CanNotInitializePreferences. Other failures
                    // in this block reach the catch and return false without touching the error
                    // code.
                    if (Pref == null)
                    {
                        RbcrError.Code = ERbcrErrorCode.CanNotInitializePreferences;    return false;
                    }

                    // The language code is stored as read, narrowed from the long value to int.
                    LanguageCode = (int)Pref.GetLongValue("RBCR_INTERNATIONAL", "RBCR_LANG");
                    
                    // Convert.ToBoolean maps any nonzero stored value to true and zero to false.
                    // The same rule applies to the flags that follow.
                    CommandLineOnly = Convert.ToBoolean(Pref.GetLongValue("RBCR_GENERAL", "RBCR_COMMAND"));
                    TableAutoUpdate = Convert.ToBoolean(Pref.GetLongValue("RBCR_GENERAL", "RBCR_PAR_TABLE_UPDATE"));
                    FoldByDiam = Convert.ToBoolean(Pref.GetLongValue("RBCR_GENERAL", "RBCR_PAR_BARFLEX_DIAM"));
                    EqualBarMsg = Convert.ToBoolean(Pref.GetLongValue("RBCR_GENERAL", "RBCR_PAR_EQREIN_MSG"));

                    // This flag is stored inverted: a nonzero RBCR_PAR_MACRTAB_ONE makes
                    // TableLocal false, and zero makes it true.
                    TableLocal = !Convert.ToBoolean(Pref.GetLongValue("RBCR_GENERAL", "RBCR_PAR_MACRTAB_ONE"));

                    // The pulled-bar symbol and formwork dimension flags are not read from
                    // preferences. They are derived from the design norm name that Norm.Initialize
                    // stored earlier.
                    PulledBarSymbol = IsNormPull;

                    DimFormwork = IsNormDimFormworkAndAnchor();

                    // The line type scale follows Units.Work, which Units.Initialize set before
                    // this runs.
                    LineTypeScale = GetLineTypeScale();

                    return true;
                }
                catch
                {
                    // The fields read before the exception keep their new values, and the rest
                    // keep their previous ones.
                    return false;
                }
            }

            #endregion

            #region Norm.


            /// <summary>
            /// Check if current Norm support DimFormwork And Anchor.
            /// </summary>
            /// <returns>true if supported; false otherwise.</returns>
            private static bool IsNormDimFormworkAndAnchor()
            {
                // A design norm name beginning with BAEL turns formwork and anchor dimensions off.
                // Every other name, including the empty default, turns them on. A null name
                // throws, and the catch in Display.Initialize turns that into false.
                return (!Norm.Design.StartsWith("BAEL"));
            }

            #endregion

            #region UI Linar Settings.

            /// <summary>
            /// Get Line Type Scale.
            /// </summary>
            /// <returns>line type scale for the work units.</returns>
            private static double GetLineTypeScale()
            {
                // Converts the work length unit into a line type factor; for example, work unit CM
                // gives 0.1 and M gives 0.001.
                switch (RbcrPref.Units.Work)
                {
                    case ERbcrUnit.M: return 0.001;

                    case ERbcrUnit.DM: return 0.01;

                    case ERbcrUnit.CM: return 0.1;

                    // MM and every other unit, imperial ones included, fall through to 1.0.
                    default: return 1.0;
                }
            }

            #endregion

            #region Norm - Pull.

            /// <summary>
            /// Check if current Norm support Pulled Bars.
            /// </summary>
            /// <returns>true if supported; false otherwise.</returns>
            private static bool IsNormPull
            {
                get
                {
                    // Reads the norm name on each access, so the result tracks whatever
                    // Norm.Initialize last stored.
                    string norm = RbcrPref.Norm.Design;

                    // True when the name begins with any of the three prefixes. StartsWith is
                    // case-sensitive here, so the same letters in a different case do not match.
                    return ((norm.StartsWith("PN-")) || (norm.StartsWith("DM ")) || (norm.StartsWith("EC2 - Ita")));
                }
            }

            #endregion

            #region View.

            /// <summary>
            /// Get view scale factor.
            /// </summary>
            /// <returns>view scare factor; 0. for error.</returns>
            public static double Scale()
            {
                // Returns 0 instead of throwing when the host system, the drawing context manager
                // or a usable viewport scale is missing, so callers must treat 0 as failure.
                if (RbcrSys.Solradex == null) return 0.0;

                IRbctDotDrawingContextMngr v = RbcrSys.Solradex.GetDrawingContextMngr();

                if (v == null) return 0.0;

                // The viewport scale is queried on every call, so scaled sizes follow the
                // currently working viewport.
                double scale = v.GetWorkingViewportScale();

                // A scale whose magnitude is below RbcrGeom.EpsylonVector counts as zero, which
                // also keeps the division below away from zero.
                if (Math.Abs(scale) < RbcrGeom.EpsylonVector) return 0.0; // Epsylon.

                // Returns the inverse of the viewport scale; for example, a viewport scale of 0.01
                // gives 100.
                return 1.0 / scale;
            }

            /// <summary>
            /// Get scale factor for graphical.
            /// </summary>
            /// <returns>view scale factor / 20.</returns>
            public static double ScaleFactor()
            {
                // Divides the view factor by ScaleDivider; for example, Scale() of 50 gives 2.5,
                // and an error result of 0 stays 0.
                return Scale() / ScaleDivider;
            }

            #endregion
        }

        #endregion

        #region Norm.

        /// <summary>
        /// Settings specific to a particular norm.
        /// </summary>
        public static class Norm
        {
            #region Norm Data.

            /// <summary>
            /// Reinforcement Design Norm.
            /// </summary>
            private static string Design_ = "";

            /// <summary>
            /// Reinforcement Seismic.
            /// </summary>
            private static bool Seismic_ = false;

            /// <summary>
            /// Drawing Norm.
            /// </summary>
            private static string Drawing_ = "";

            /// <summary>
            /// Reinforcement Database.
            /// </summary>
            private static string ReinfDatabase_ = "";

            /// <summary>
            /// Wire Fabric Database.
            /// </summary>
            private static string WireFabricDatabase_ = "";

            /// <summary>
            /// Wire Fabric Steel.
            /// </summary>
            private static string WireFabricSteel_ = "";

            /// <summary>
            /// Reinforcement Cover (Longitude).
            /// </summary>
            private static double LongReinfCover_ = 0.0;

            /// <summary>
            /// Reinforcement Cover (Transverse).
            /// </summary>
            private static double TransReinfCover_ = 0.0;

            /// <summary>
            /// Reinforcement Laps (Longitude).
            /// </summary>
            private static double LongReinfLap_ = 0.0;

            /// <summary>
            /// Reinforcement Laps (Transverse).
            /// </summary>
            private static double TransReinfLap_ = 0.0;

            /// <summary>
            /// Reinforcement Laps (Distribution).
            /// </summary>
            private static double DistrReinfLap_ = 0.0;

            /// <summary>
            /// Reinforcement Steel (Longitude).
            /// </summary>
            private static string LongReinfSteel_ = "";

            /// <summary>
            /// Reinforcement Steel (Transverse).
            /// </summary>
            private static string TransReinfSteel_ = "";

            /// <summary>
            /// Reinforcement Steel (Distribution).
            /// </summary>
            private static string DistrReinfSteel_ = "";
            

            #endregion

            #region Norm Public.

            /// <summary>
            /// Norm (Design).
            /// </summary>
            public static string Design { get { return Design_; } }

            /// <summary>
            /// Seismic.
            /// </summary>
            public static bool isSeismic { get { return Seismic_; } }

            /// <summary>
            /// Norm (Drawing).
            /// </summary>
            public static string Drawing { get { return Drawing_; } }

            /// <summary>
            /// Reinforcement Database.
            /// </summary>
            public static string ReinfDatabase { get { return ReinfDatabase_; } }

            /// <summary>
            /// Wire Fabric Database.
            /// </summary>
            public static string WireFabricDatabase { get { return WireFabricDatabase_; } }

            /// <summary>
            /// Wire Fabric Steel.
            /// </summary>
            public static string WireFabricSteel { get { return WireFabricSteel_; } }

            /// <summary>
            /// Reinforcement Cover (Longitude).
            /// </summary>
            public static double LongReinfCover { get { return PrefDimension(LongReinfCover_); } }

            /// <summary>
            /// Reinforcement Cover (Transverse).
            /// </summary>
            public static double TransReinfCover { get { return PrefDimension(TransReinfCover_); } }

            /// <summary>
            /// Reinforcement Laps (Longitude).
            /// </summary>
            public static double LongReinfLap { get { return LongReinfLap_; } }

            /// <summary>
            /// Reinforcement Laps (Transverse).
            /// </summary>
            public static double TransReinfLap { get { return TransReinfLap_; } }

            /// <summary>
            /// Reinforcement Laps (Distribution).
            /// </summary>
            public static double DistrReinfLap { get { return DistrReinfLap_; } }

            /// <summary>
            /// Reinforcement Steel (Longitude).
            /// </summary>
            public static string LongReinfSteel { get { return LongReinfSteel_; } }

            /// <summary>
            /// Reinforcement Steel (Transverse).
            /// </summary>
            public static string TransReinfSteel { get { return TransReinfSteel_; } }

            /// <summary>
            /// Reinforcement Steel (Distribution).
            /// </summary>
            public static string DistrReinfSteel { get { return DistrReinfSteel_; } }
            

            #endregion

            #region Initialize.

            /// <summary>
            /// Norms Initialize(2).
            /// </summary>
            internal static bool Initialize()
            {
                // Without the host system object the method returns false, and every norm field
                // keeps its previous value.
                if (RbcrSys.Solradex == null) return false;

                // There is no try/catch here, unlike Display.Initialize, so an exception from the
                // job settings propagates to the caller of RbcrPref.Initialize.
                IRbcrDotJobSettings jobSetting = RbcrSys.Solradex.GetReinforcementJobSettings();

                if (jobSetting == null)
                {
                    // A null job settings object records CanNotInitializeJobSettings before the
                    // method fails.
                    RbcrError.Code = ERbcrErrorCode.CanNotInitializeJobSettings; return false;
                }

                // Norm names are copied as the host reports them. Display relies on Design when it
                // initializes right afterwards.
                Design_ = jobSetting.Norms.Reinforce;
                // Seismic is on only when the stored flag equals 1; any other value means off.
                Seismic_ = (1 == jobSetting.Norms.ReinforceSeismic);
                Drawing_ = jobSetting.Norms.Drawing;

                // The database file names and the wire fabric steel class are kept as plain
                // strings for other code to open or display.
                ReinfDatabase_ = jobSetting.Materials.BarDataBaseFile;
                WireFabricDatabase_ = jobSetting.Materials.MeshDataBaseFile;
                WireFabricSteel_ = jobSetting.Materials.MashReinfSteelClaas;

                // Covers are stored as read. Their getters go through unscaled PrefDimension, so
                // callers receive these same numbers.
                LongReinfCover_ = jobSetting.Materials.ReinforcementCover;
                TransReinfCover_ = jobSetting.Materials.ReinforcementCoverBS;

                // The lap values are taken from the bend properties for each bar role and returned
                // without conversion.
                LongReinfLap_ = jobSetting.Materials.LongReinfSteelBend;
                TransReinfLap_ = jobSetting.Materials.TranReinfSteelBend;
                DistrReinfLap_ = jobSetting.Materials.DistReinfSteelBend;

                // The steel class names for the three bar roles are stored as strings.
                LongReinfSteel_ = jobSetting.Materials.LongReinfSteelClass;
                TransReinfSteel_ = jobSetting.Materials.TranReinfSteelClass;
                DistrReinfSteel_ = jobSetting.Materials.DistReinfSteelClass;

                return true;
            }

            #endregion
        }

        #endregion

        #region Style.

        /// <summary>
        /// Redefine object style to use them.
        /// </summary>
        public static class Style
        {
            #region Style Operations.

            /// <summary>
            /// Initialize(3).
            /// </summary>
            internal static bool Initialize()
            {
                // The loaders run in sequence and the first false stops the rest. Later groups
                // then keep their defaults or previously loaded values.
                if (!ShapeDescription.Initialize()) return false;

                // Distribution, pulled-shape and shape descriptions each use a different
                // description category, resolved through InitiateContext.
                if (!DistributionDescription.Initialize()) return false;

                if (!PulledShapeDescription.Initialize()) return false;

                // Dimensions reads the active document rather than a style iterator, so it fails
                // when no document is open.
                if (!Dimensions.Initialize()) return false;

                // Symbol is loaded last; its result decides whether Style, and therefore
                // RbcrPref.Initialize, reports success.
                if (!Symbol.Initialize()) return false;

                return true;
            }

            /// <summary>
            /// Get current object style.
            /// </summary>
            /// <param name="currStyle">The name of current object style.</param>
            /// <param name="result">The data object style iterator.</param>
            private static bool InitiateContext(string currStyle, out IRbcrDotDescriptionStyleIterator result)
            {
                // result is nulled first, so the early false exits hand back null. After a failed
                // name match, however, it is left pointing at the iterator.
                result = null;

                if (null == RbcrSys.Solradex) return false;

                // Description styles come from the reinforcement edit service, while the symbol
                // overload below uses the general edit service.
                IRbcrDotDbEditService rbctDotDBEditService = RbcrSys.Solradex.GetReinforcementDbEditService();                

                if (rbctDotDBEditService == null)
                {
                    // A missing service records ServiceIsNull and the caller's loader stops.
                    RbcrError.Code = ERbcrErrorCode.ServiceIsNull; return false;
                }

                // The iterator is created for the style category key and is then positioned on the
                // concrete style that the job settings name for that category.
                result = rbctDotDBEditService.CreateDescriptionStyleIterator(currStyle);

                if (result == null)
                {
                    RbcrError.Code = ERbcrErrorCode.IteratorIsNull; return false;
                }

                // Style Name.
                string sname; if (!GetCurrStyle(currStyle, out sname)) return false;

                // The iterator is reset before the search, then advanced until its Name equals the
                // wanted style name or IsEnd reports the end.
                result.Reset();

                while ((sname != result.Name) && (!result.IsEnd())) result.Next();

                // Succeeds only when the entry the iterator stopped on carries the wanted name.
                // For example, with styles A, B and C and wanted B, it stops on B and returns
                // true; with wanted D, it stops at the end and returns false without an error
                // code.
                return (sname == result.Name);
            }

            /// <summary>
            /// Symbol-style overload: it creates the iterator for the category key and returns it
            /// unpositioned, because Section.Initialize reads the default data rather than a named
            /// entry.
            /// </summary>
            private static bool InitiateContext(string currStyle, out IRbctDotSymbolStyleIterator result)
            {
                result = null;

                if (null == RbcrSys.Solradex) return false;

                IRbctDotDbEditService rbctDotDBEditService = RbcrSys.Solradex.GetDbEditService();

                if (rbctDotDBEditService == null)
                {
                    RbcrError.Code = ERbcrErrorCode.ServiceIsNull; return false;
                }

                // A null iterator records IteratorIsNull, just as in the description overload.
                result = rbctDotDBEditService.CreateSymbolStyleIterator(currStyle);

                if (result == null)
                {
                    RbcrError.Code = ERbcrErrorCode.IteratorIsNull; return false;
                }

                // No name lookup follows, so success only requires a non-null iterator.
                return true;
            }

            /// <summary>
            /// Get current object style.
            /// </summary>
            /// <param name="currStyle">The name of current object style.</param>
            /// <param name="result">The name of concrete object style.</param>
            private static bool GetCurrStyle(string currStyle, out string result)
            {
                // Defaults to the empty string, so a caller that ignores the false result compares
                // against an empty name.
                result = "";

                if (RbcrSys.Solradex == null) return false;

                // Job settings are fetched again here rather than passed in, so the name reflects
                // their state at the time of the call.
                IRbcrDotJobSettings jobSetting = RbcrSys.Solradex.GetReinforcementJobSettings();

                if (jobSetting == null)
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotInitializeJobSettings; return false;
                }

                // Only the three category keys used by the description loaders are known. Any
                // other key returns false with result left empty and no error code set.
                switch (currStyle)
                {
                    case "RBCR_OBJ_DESC_SHAPE":

                        result = jobSetting.BarStyle.SchapeDescription;

                        // A null style name counts as failure. An empty name passes here and then
                        // simply fails to match in the iterator search.
                        return (null != result);

                    case "RBCR_OBJ_DESC_REIN_VIEW":

                        result = jobSetting.BarStyle.ViewDescription;

                        return (null != result);

                    case "RBCR_OBJ_DESC_SCHEM":

                        result = jobSetting.BarStyle.SchemDescription;

                        return (null != result);

                    default:

                        return false;
                }
            }

            /// <summary>
            /// Convert style size to drawing units.
            /// </summary>
            /// <param name="a">size value.</param>
            private static double PrefUnits(double a)
            {
                // Style sizes are read as inches in imperial mode and as millimetres otherwise,
                // then converted to the work length unit. Every style field therefore holds work
                // units before any view scaling.
                if (RbcrPref.Units.isImperial)
                {
                    return RbcrConvert.FromTo(a, ERbcrUnit.IN, RbcrPref.Units.Work);
                }

                // The metric branch also covers the state before Units.Initialize, when isImperial
                // is still false and Work is still MM.
                return RbcrConvert.FromTo(a, ERbcrUnit.MM, RbcrPref.Units.Work);
            }

            #endregion

            #region Reinforcement Dimensions.

            /// <summary>
            /// Redefined for reinforcement's dimensions.
            /// </summary>
            public static class Dimensions
            {
                #region Properties.

                /// <summary>
                /// The size of the text for the dimension.
                /// </summary>
                private static double TSize;

                /// <summary>
                /// The distance from the text to the size line.
                /// </summary>
                private static double TDist;

                /// <summary>
                /// Extension line.
                /// </summary>
                private static double ESize;

                #endregion

                #region Constructor.

                /// <summary>
                /// .CTor().
                /// </summary>
                static Dimensions() { }

                #endregion

                #region Public.

                /// <summary>
                /// The size of the text for the dimension.
                /// </summary>
                public static double TextSize { get { return RbcrPref.PrefDimension(TSize); } }

                /// <summary>
                /// The distance from the text to the size line.
                /// </summary>
                public static double TextDistance { get { return RbcrPref.PrefDimension(TDist); } }

                /// <summary>
                /// Extension line size.
                /// </summary>
                public static double ExtensionLength { get { return RbcrPref.PrefDimension(ESize); } }

                #endregion

                #region Public initialize.

                /// <summary>
                /// Reads the DIMTXT, DIMGAP and DIMEXO document variables into the three fields,
                /// converted through PrefUnits. The getters use unscaled PrefDimension, so these
                /// sizes are not multiplied by the view scale, unlike the other style sizes.
                /// </summary>
                internal static bool Initialize()
                {
                    // With no host application object or no active document, the method returns
                    // false without setting an error code.
                    if (RbcrSys.AutoCAD == null) return false;

                    IRbctDotAcadDocument ad = RbcrSys.AutoCAD.ActiveDocument;

                    if (ad == null) return false;

                    try
                    {
                        // Each variable value is unboxed as Double; a value of another type
                        // throws, and the catch records CanNotInitializePreferences. A failure
                        // part-way leaves the fields already read updated.
                        TSize = RbcrPref.Style.PrefUnits((Double)ad.GetVariable("DIMTXT"));
                        TDist = RbcrPref.Style.PrefUnits((Double)ad.GetVariable("DIMGAP"));

                        ESize = RbcrPref.Style.PrefUnits((Double)ad.GetVariable("DIMEXO"));

                        return true;
                    }
                    catch
                    {
                        RbcrError.Code = ERbcrErrorCode.CanNotInitializePreferences;    return false;
                    }
                }

                #endregion
            }

            #endregion

            #region Distribution Description Style.

            /// <summary>
            /// Redefined for distribution description object.
            /// </summary>
            public static class DistributionDescription
            {
                #region Properties.

                /// <summary>
                /// Index of the style entry used by the parameterless getters and as the fallback
                /// for out-of-range indexes. It stays 0 until Initialize reads it from the style.
                /// </summary>
                private static int Active_ = 0;

                /// <summary>
                /// Parallel arrays with one slot per leader list entry of the view description
                /// style. They are all sized together by CreateDistributionDescriptionData and stay
                /// null until a list of at least one entry has been loaded.
                /// </summary>
                private static int[] TabletShape_;
                private static double[] TabletSize_;
                private static int[] TabletPlace_;

                private static double[] PositionSize_;

                private static double[] TextSize_;
                private static double[] TextDistance_;
                private static int[] TextPlace_;

                /// <summary>
                /// The line mark, space line and multi-tablet values are filled from the same TB_2
                /// link attribute of each entry.
                /// </summary>
                private static double[] LineMarkExtSize_;
                private static double[] LineMarkIntSize_;
                private static bool[] LineSpaceHave_;
                private static double[] LineSpace_;

                /// <summary>
                /// Shape size and distance come from the shape dimension attribute of each entry.
                /// </summary>
                private static double[] ShapeSize_;
                private static double[] ShapeDistance_;

                private static double[] MultiTabletDistance_;

                #endregion

                #region Public.

                /// <summary>
                /// Actively style for newly objects.
                /// </summary>
                public static int Active { get { return Active_; } }



                /// <summary>
                /// Tablet shape.
                /// </summary>
                public static int TabletShape()
                {
                    // The parameterless form reads the active entry.
                    return TabletShape(Active);
                }

                /// <summary>
                /// Tablet shape.
                /// </summary>
                /// <param name="n">Index.</param>
                public static int TabletShape(int n)
                {
                    // A null array means no list has been loaded, so 0 is returned. The same holds
                    // for every getter below.
                    if (TabletShape_ == null) return 0; // Error.

                    // An index below 0 or past the last slot falls back to Active. For example,
                    // with 3 entries and Active 1, both n = 5 and n = -1 read entry 1. Active
                    // itself is used as is, so it must lie within the arrays.
                    return TabletShape_[((n < 0) || (n > TabletShape_.Length - 1)) ? Active : n];
                }
                
                /// <summary>
                /// Tablet size.
                /// </summary>
                public static double TabletSize()
                {
                    // Returns the scaled size of the active entry.
                    return TabletSize(Active);
                }

                /// <summary>
                /// Tablet size.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double TabletSize(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (TabletSize_ == null) return 0.0; // Error.

                    // Size values are also multiplied by the view scale; for example, a stored 3.0
                    // at viewport scale 0.02 returns 150.
                    return RbcrPref.PrefDimension(TabletSize_[((n < 0) || (n > TabletSize_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Tablet place.
                /// </summary>
                public static int TabletPlace()
                {
                    // Returns the placement code of the active entry.
                    return TabletPlace(Active);
                }

                /// <summary>
                /// Tablet place.
                /// </summary>
                /// <param name="n">Index.</param>
                public static int TabletPlace(int n)
                {
                    // A placement code of 0 is returned both when no list is loaded and when the
                    // entry really stores 0.
                    if (TabletPlace_ == null) return 0; // Error.

                    // Placement codes are returned as stored, with no unit conversion or scaling.
                    return TabletPlace_[((n < 0) || (n > TabletPlace_.Length - 1)) ? Active : n];
                }
                
                /// <summary>
                /// Position size.
                /// </summary>
                public static double PositionSize()
                {
                    // Returns the scaled extent of the active entry.
                    return PositionSize(Active);
                }

                /// <summary>
                /// Position size.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double PositionSize(int n)
                {
                    // Returns 0.0 before a list is loaded, the same result as an entry whose
                    // extent is 0.
                    if (PositionSize_ == null) return 0.0; // Error.

                    // Same bounds fallback as TabletShape, then view scaling.
                    return RbcrPref.PrefDimension(PositionSize_[((n < 0) || (n > PositionSize_.Length - 1)) ? Active : n], true);
                }



                /// <summary>
                /// Text size.
                /// </summary>
                public static double TextSize()
                {
                    // Returns the scaled text size of the active entry.
                    return TextSize(Active);
                }

                /// <summary>
                /// Text size.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double TextSize(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (TextSize_ == null) return 0.0; // Error.

                    // The text size was converted to work units at load time and is scaled by the
                    // view here.
                    return RbcrPref.PrefDimension(TextSize_[((n < 0) || (n > TextSize_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Text distance.
                /// </summary>
                public static double TextDistance()
                {
                    // Returns the scaled text distance of the active entry.
                    return TextDistance(Active);
                }

                /// <summary>
                /// Text distance.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double TextDistance(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (TextDistance_ == null) return 0.0; // Error.

                    // The stored relative text position goes through the same bounds fallback and
                    // view scaling.
                    return RbcrPref.PrefDimension(TextDistance_[((n < 0) || (n > TextDistance_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Text place.
                /// </summary>
                public static double TextPlace()
                {
                    // The parameterless form widens the int placement code of the active entry to
                    // double.
                    return TextPlace(Active);
                }

                /// <summary>
                /// Text place.
                /// </summary>
                /// <param name="n">Index.</param>
                public static int TextPlace(int n)
                {
                    // Returns 0 before any list is loaded.
                    if (TextPlace_ == null) return 0; // Error.

                    // The indexed form returns the integer code as stored.
                    return TextPlace_[((n < 0) || (n > TextPlace_.Length - 1)) ? Active : n];
                }



                /// <summary>
                /// Line marks extent.
                /// </summary>
                public static double LineMarkExtSize()
                {
                    // Returns the outer mark size of the active entry.
                    return LineMarkExtSize(Active);
                }

                /// <summary>
                /// Line mark extent.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double LineMarkExtSize(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (LineMarkExtSize_ == null) return 0.0; // Error.

                    // Holds mark size 1 from the TB_2 attribute, scaled by the view.
                    return RbcrPref.PrefDimension(LineMarkExtSize_[((n < 0) || (n > LineMarkExtSize_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Line mark internal.
                /// </summary>
                public static double LineMarkIntSize()
                {
                    // Returns the inner mark size of the active entry.
                    return LineMarkIntSize(Active);
                }

                /// <summary>
                /// Line mark internal.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double LineMarkIntSize(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (LineMarkIntSize_ == null) return 0.0; // Error.

                    // Holds mark size 2 from the TB_2 attribute, scaled by the view.
                    return RbcrPref.PrefDimension(LineMarkIntSize_[((n < 0) || (n > LineMarkIntSize_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Line space show.
                /// </summary>
                public static bool LineSpaceHave()
                {
                    // Tells whether the active entry draws a space line.
                    return LineSpaceHave(Active);
                }

                /// <summary>
                /// Line space show.
                /// </summary>
                /// <param name="n">Index.</param>
                public static bool LineSpaceHave(int n)
                {
                    // Returns false before any list is loaded.
                    if (LineSpaceHave_ == null) return false; // Error.

                    // Returns the stored flag, which was set only when the source value equalled
                    // 1.
                    return LineSpaceHave_[((n < 0) || (n > LineSpaceHave_.Length - 1)) ? Active : n];
                }

                /// <summary>
                /// Line space size.
                /// </summary>
                public static double LineSpace()
                {
                    // Returns the space line distance of the active entry.
                    return LineSpace(Active);
                }

                /// <summary>
                /// Line space size.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double LineSpace(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (LineSpace_ == null) return 0.0; // Error.

                    // The distance is returned scaled whether or not LineSpaceHave is set for that
                    // entry.
                    return RbcrPref.PrefDimension(LineSpace_[((n < 0) || (n > LineSpace_.Length - 1)) ? Active : n], true);
                }



                /// <summary>
                /// Shape size.
                /// </summary>
                public static double ShapeSize()
                {
                    // Returns the shape size of the active entry.
                    return ShapeSize(Active);
                }

                /// <summary>
                /// Shape size.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double ShapeSize(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (ShapeSize_ == null) return 0.0; // Error.

                    // Reads the value loaded from the shape dimension text style parameter, scaled
                    // by the view.
                    return RbcrPref.PrefDimension(ShapeSize_[((n < 0) || (n > ShapeSize_.Length - 1)) ? Active : n], true);
                }

                /// <summary>
                /// Shape distance.
                /// </summary>
                public static double ShapeDistance()
                {
                    // Returns the shape distance of the active entry.
                    return ShapeDistance(Active);
                }

                /// <summary>
                /// Shape distance.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double ShapeDistance(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (ShapeDistance_ == null) return 0.0; // Error.

                    // Reads the value loaded from the general shape parameter, scaled by the view.
                    return RbcrPref.PrefDimension(ShapeDistance_[((n < 0) || (n > ShapeDistance_.Length - 1)) ? Active : n], true);
                }



                /// <summary>
                /// Description distance in multi tablets.
                /// </summary>
                public static double MultiTabletDistance()
                {
                    // Returns the multi-tablet distance of the active entry.
                    return MultiTabletDistance(Active);
                }

                /// <summary>
                /// Description distance in multi tablets.
                /// </summary>
                /// <param name="n">Index.</param>
                public static double MultiTabletDistance(int n)
                {
                    // Returns 0.0 before any list is loaded.
                    if (MultiTabletDistance_ == null) return 0.0; // Error.

                    // Holds the multi-storey distance of the TB_2 attribute, scaled by the view.
                    return RbcrPref.PrefDimension(MultiTabletDistance_[((n < 0) || (n > MultiTabletDistance_.Length - 1)) ? Active : n], true);
                }

                #endregion

                #region Style Operations.

                /// <summary>
                /// Initialize(4).
                /// </summary>
                internal static bool Initialize()
                {
                    // 'RBCR_OBJ_DESC_REIN_VIEW'.
                    IRbcrDotDescriptionStyleIterator v; if (!InitiateContext("RBCR_OBJ_DESC_REIN_VIEW", out v)) return false;

                    // If InitiateContext failed, the method has already returned false and the
                    // arrays are left unchanged.
                    try
                    {
                        // The data belongs to the iterator entry matched in InitiateContext, that
                        // is, the view description style named by the job settings.
                        IRbcrDotData Data = v.GetData();

                        // The attribute at index -1 holds the active entry number, and the count
                        // of the list attribute tells how many entries to load.
                        IRbcrDotAttribute Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_VIEW_REIN_LEADER_MPS, -1);

                        int List_size = Data.GetAttributeNumber(eRBCR_ATT.eRBCR_ATTRIB_LIST_REIN_LEADER_MPS);

                        // Stored as read from the style; the getters depend on it as their
                        // fallback index.
                        Active_ = (int)Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_VIEW_REIN_MLP_INDEX, -1);

                        // The arrays are reallocated to the list size before filling. A size under
                        // 1 keeps the arrays that were there before.
                        CreateDistributionDescriptionData(List_size);

                        // Each entry is filled on its own, so a failing entry does not stop the
                        // loop.
                        for (int i = 0; i < List_size; ++i) InitializeRd_Description(i, Data);

                        // Drops the local iterator reference. Success is reported even if some
                        // entries failed inside InitializeRd_Description.
                        v = null;   return true;
                    }
                    catch
                    {
                        // An exception while reading the count, the active index or the data
                        // returns false. Arrays already reallocated keep their zero defaults.
                        v = null;   return false;
                    }
                }

                /// <summary>
                /// Create distribution description data containers. Used with the initialization.
                /// </summary>
                /// <param name="nLen">Length of datas.</param>
                private static void CreateDistributionDescriptionData(int nLen)
                {
                    // A zero or negative length leaves the arrays untouched: null on a first load,
                    // or the previous list's arrays on a reload.
                    if (nLen < 1) return;


                    // All fourteen arrays share one length, so any index that is valid for one is
                    // valid for all.
                    TabletShape_ = new int[nLen];
                    TabletSize_ = new double[nLen];
                    TabletPlace_ = new int[nLen];

                    PositionSize_ = new double[nLen];

                    TextSize_ = new double[nLen];
                    TextDistance_ = new double[nLen];
                    TextPlace_ = new int[nLen];

                    LineMarkExtSize_ = new double[nLen];
                    LineMarkIntSize_ = new double[nLen];
                    LineSpaceHave_ = new bool[nLen];
                    LineSpace_ = new double[nLen];

                    ShapeSize_ = new double[nLen];
                    ShapeDistance_ = new double[nLen];

                    MultiTabletDistance_ = new double[nLen];
                }

                /// <summary>
                /// Initialize part of distribution description. Used with the initialization.
                /// </summary>
                /// <param name="i">Index.</param>
                /// <param name="data">Data interface.</param>
                private static void InitializeRd_Description(int i, IRbcrDotData data)
                {
                    // Reads four attribute groups at list index i into slot i. Lengths go through
                    // PrefUnits, while integer codes and flags are stored raw. An exception
                    // part-way leaves the rest of slot i at 0 or false, and the caller's loop
                    // continues with i + 1.
                    try
                    {
                        // Required distribution.
                        IRbcrDotAttribute Attrib = data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_LIST_REIN_LEADER_MPS, i);

                        // The leader group supplies the tablet symbol code, tablet size, placement
                        // code and extent.
                        TabletShape_[i] = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_REIN_LEADER_MPS_SYMBOL, -1);
                        TabletSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_REIN_LEADER_MPS_SIZE, -1));
                        TabletPlace_[i] = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_REIN_LEADER_MPS_PLACEMENT, -1);

                        PositionSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_REIN_LEADER_MPS_EXTENT, -1));

                        // Description.
                        Attrib = data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_LIST_REIN_TB_1, i);

                        // The TB_1 description group supplies the text size, the relative text
                        // position and the text placement code.
                        TextSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_TEXTSIZE, -1));
                        TextDistance_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_RELATIVE_POSITION, -1));
                        TextPlace_[i] = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_1_TEXT_PLACEMENT, -1);

                        // Link.
                        Attrib = data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_LIST_REIN_TB_2, i);

                        // The TB_2 link group supplies both mark sizes, the space line flag and
                        // distance, and the multi-storey distance kept as MultiTabletDistance.
                        LineMarkExtSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_2_MARK_SIZE_1, -1));
                        LineMarkIntSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_2_MARK_SIZE_2, -1));

                        // The flag is true only for a stored value of 1.
                        LineSpaceHave_[i] = (1 == Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_2_ADD_WITH_SPACE_LINE, -1));
                        LineSpace_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_2_SPACE_LINE_DIST, -1));

                        MultiTabletDistance_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_2_MULTI_STOREY_DIST, -1));

                        // Shape Link.
                        Attrib = data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_REIN_TB_SHAPE_DIM, i);

                        // In the shape dimension group, the TEXT_STYLE parameter fills ShapeSize
                        // and SHAPE_GENERAL fills ShapeDistance.
                        ShapeSize_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_TEXT_STYLE, -1));
                        ShapeDistance_[i] = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_SHAPE_GENERAL, -1));
                    }
                    catch
                    {
                        // Do nothing.
                    }
                }

                #endregion
            }

            #endregion

            #region Pulled Shape Description Style.

            /// <summary>
            /// Redefined for pulled shape description object.
            /// </summary>
            public static class PulledShapeDescription
            {
                #region Properties.

                /// <summary>
                /// Shape.
                /// </summary>
                private static int TabletShape_;

                /// <summary>
                /// Tablet Size.
                /// </summary>
                private static double TabletSize_;

                /// <summary>
                /// Position size.
                /// </summary>
                private static double PositionSize_;

                /// <summary>
                /// Text size.
                /// </summary>
                private static double TextSize_;

                /// <summary>
                /// Text distance.
                /// </summary>
                private static double TextDistance_;

                /// <summary>
                /// SegmentTextSize.
                /// </summary>
                private static double SegmentTextSize_;

                /// <summary>
                /// SegmentTextDistance.
                /// </summary>
                private static double SegmentTextDistance_;

                #endregion

                #region Public.

                /// <summary>
                /// Shape.
                /// </summary>
                public static int TabletShape { get { return TabletShape_; } }

                /// <summary>
                /// Tablet Size.
                /// </summary>
                public static double TabletSize { get { return RbcrPref.PrefDimension(TabletSize_, true); } }

                /// <summary>
                /// Position size.
                /// </summary>
                public static double PositionSize { get { return RbcrPref.PrefDimension(PositionSize_, true); } }

                /// <summary>
                /// Text size.
                /// </summary>
                public static double TextSize { get { return RbcrPref.PrefDimension(TextSize_, true); } }

                /// <summary>
                /// Text distance.
                /// </summary>
                public static double TextDistance { get { return RbcrPref.PrefDimension(TextDistance_, true); } }

                /// <summary>
                /// SegmentTextSize.
                /// </summary>
                public static double SegmentTextSize { get { return RbcrPref.PrefDimension(SegmentTextSize_, true); } }

                /// <summary>
                /// SegmentTextDistance.
                /// </summary>
                public static double SegmentTextDistance { get { return RbcrPref.PrefDimension(SegmentTextDistance_, true); } }

                #endregion

                #region Style Operations.

                /// <summary>
                /// Initialize(5).
                /// </summary>
                internal static bool Initialize()
                {
                    // 'RBCR_OBJ_DESC_SCHEM'.
                    IRbcrDotDescriptionStyleIterator v; if (!InitiateContext("RBCR_OBJ_DESC_SCHEM", out v)) return false;

                    // If InitiateContext failed, the method has already returned false and every
                    // field keeps its previous value.
                    try
                    {
                        // The data is the schematic description style matched by name; each
                        // attribute here is single-valued and read at index -1.
                        IRbcrDotData Data = v.GetData();

                        // Required distribution.
                        IRbcrDotAttribute Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_SR_LEADER_MPS, -1);

                        // The leader group supplies the symbol code, tablet size and extent. This
                        // style has no placement code.
                        TabletShape_ = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_SR_LEADER_MPS_SYMBOL, -1);
                        TabletSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_SR_LEADER_MPS_SIZE, -1));

                        PositionSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_SR_LEADER_MPS_EXTENT, -1));

                        // Description.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_LIST_ASTRA_1, -1);

                        // ASTRA_1 and ASTRA_2 are read with the same two parameters. This gives
                        // separate text size and distance for the main description and for the
                        // segment text.
                        TextSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_TEXTSIZE, -1));
                        TextDistance_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_RELATIVE_POSITION, -1));

                        // Link Reinforcement View Description.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_LIST_ASTRA_2, -1);

                        SegmentTextSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_TEXTSIZE, -1));
                        SegmentTextDistance_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_RELATIVE_POSITION, -1));

                        // Success means every attribute read without throwing.
                        v = null;   return true;
                    }
                    catch
                    {
                        // Any failure returns false, and the fields set before the exception keep
                        // their new values.
                        v = null;   return false;
                    }
                }

                #endregion
            }

            #endregion

            #region Shape Description Style.

            /// <summary>
            /// Redefined for shape description object.
            /// </summary>
            public static class ShapeDescription
            {
                #region Properties.

                /// <summary>
                /// Shape.
                /// </summary>
                private static int TabletShape_;

                /// <summary>
                /// Tablet Size.
                /// </summary>
                private static double TabletSize_;

                /// <summary>
                /// Tablet Placement.
                /// </summary>
                private static int TabletPlace_;

                /// <summary>
                /// Position size.
                /// </summary>
                private static double PositionSize_;

                /// <summary>
                /// Text size.
                /// </summary>
                private static double TextSize_;

                /// <summary>
                /// Text distance.
                /// </summary>
                private static double TextDistance_;

                /// <summary>
                /// Text Placement.
                /// </summary>
                private static int TextPlace_;

                /// <summary>
                /// Arrow size.
                /// </summary>
                private static double ArrowSize_;

                /// <summary>
                /// Shape present depended.
                /// </summary>
                private static bool ShapePresent_ = false;

                /// <summary>
                /// Shape size.
                /// </summary>
                private static double ShapeSize_;

                /// <summary>
                /// Shape distance.
                /// </summary>
                private static double ShapeDistance_;

                /// <summary>
                /// Shape dimension size.
                /// </summary>
                private static double ShapeDimSize_;

                /// <summary>
                /// Shape Dimension Have.
                /// </summary>
                private static bool ShapeDimHave_ = false;



                #endregion

                #region Public.

                /// <summary>
                /// Shape.
                /// </summary>
                public static int TabletShape { get { return TabletShape_; } }

                /// <summary>
                /// Tablet Size.
                /// </summary>
                public static double TabletSize { get { return RbcrPref.PrefDimension(TabletSize_, true); } }

                /// <summary>
                /// Tablet Placement.
                /// </summary>
                public static int TabletPlace { get { return TabletPlace_; } }

                /// <summary>
                /// Position size.
                /// </summary>
                public static double PositionSize { get { return RbcrPref.PrefDimension(PositionSize_, true); } }

                /// <summary>
                /// Text size.
                /// </summary>
                public static double TextSize { get { return RbcrPref.PrefDimension(TextSize_, true); } }

                /// <summary>
                /// Text distance.
                /// </summary>
                public static double TextDistance { get { return RbcrPref.PrefDimension(TextDistance_, true); } }

                /// <summary>
                /// Text Placement.
                /// </summary>
                public static int TextPlace { get { return TextPlace_; } }

                /// <summary>
                /// Arrow size.
                /// </summary>
                public static double ArrowSize { get { return RbcrPref.PrefDimension(ArrowSize_, true); } }

                /// <summary>
                /// Shape present depended.
                /// </summary>
                public static bool isShape { get { return ShapePresent_; } }

                /// <summary>
                /// Shape size.
                /// </summary>
                public static double ShapeSize { get { return RbcrPref.PrefDimension(ShapeSize_, true); } }

                /// <summary>
                /// Shape distance.
                /// </summary>
                public static double ShapeDistance { get { return RbcrPref.PrefDimension(ShapeDistance_, true); } }

                /// <summary>
                /// Shape dimension size.
                /// </summary>
                public static double ShapeDimSize { get { return RbcrPref.PrefDimension(ShapeDimSize_, true); } }

                /// <summary>
                /// Shape Dimension Have.
                /// </summary>
                public static bool isShapeDim { get { return ShapeDimHave_; } }

                #endregion

                #region Style Operations.

                /// <summary>
                /// Initialize(4).
                /// </summary>
                internal static bool Initialize()
                {
                    // 'RBCR_OBJ_DESC_SHAPE'.
                    IRbcrDotDescriptionStyleIterator v; if (!InitiateContext("RBCR_OBJ_DESC_SHAPE", out v)) return false;

                    // If InitiateContext failed, the method has already returned false and all
                    // shape fields keep their previous values.
                    try
                    {
                        // The data is the shape description style named by the job settings. Its
                        // attributes are single-valued and read at index -1.
                        IRbcrDotData Data = v.GetData();

                        // Required distribution.
                        IRbcrDotAttribute Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_MODEL_LEADER_MPS, -1);

                        // The leader group supplies the symbol code, tablet size, placement code
                        // and extent.
                        TabletShape_ = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_MODEL_LEADER_MPS_SYMBOL, -1);
                        TabletSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_MODEL_LEADER_MPS_SIZE, -1));
                        TabletPlace_ = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_MODEL_LEADER_MPS_PLACEMENT, -1);

                        PositionSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_MODEL_LEADER_MPS_EXTENT, -1));

                        // Description.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_LIST_PART, -1);

                        // The part description attribute supplies the text size and distance, and
                        // the TB_1 placement parameter supplies the text placement.
                        TextSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_TEXTSIZE, -1));
                        TextDistance_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_GENERAL_RELATIVE_POSITION, -1));
                        TextPlace_ = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_1_TEXT_PLACEMENT, -1);

                        // Link.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_ARROW, -1);

                        // The arrow size comes from its own attribute and is converted like the
                        // other lengths.
                        ArrowSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_ARROW_SIZE, -1));

                        // Shape Link.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_REIN_TB_SHAPE, -1);

                        // Both the DWG and the DXF added-text strings are read, so either one can
                        // switch the shape on.
                        string SchapeDWG = Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_ADDED_TEXT_FIRST, -1);
                        string SchapeDXF = Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_ADDED_TEXT_FIRST_DXF, -1);

                        // The shape is on when either string contains the %sch token; for example,
                        // a DWG text holding %sch sets it regardless of the DXF text. Because ||
                        // short-circuits, the DXF string is checked only when the DWG one lacks
                        // the token. A null string that gets checked throws into the catch.
                        ShapePresent_ = SchapeDWG.Contains("%sch") || SchapeDXF.Contains("%sch");

                        // Link.
                        Attrib = Data.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_DESC_REIN_TB_SHAPE_DIM, -1);

                        // The shape dimension group fills the shape text size, the shape distance
                        // and the rebar dimension size, all in work units.
                        ShapeSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_TEXT_STYLE, -1));

                        ShapeDistance_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_SHAPE_GENERAL, -1));

                        ShapeDimSize_ = PrefUnits(Attrib.GetDoubleValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_SHAPE_REBAR, -1));

                        // The label flag is true only for a stored value of 1.
                        ShapeDimHave_ = (1 == Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_DESC_REIN_TB_SHAPE_DIM_TEXT_LABEL, -1));

                        v = null; return true;
                    }
                    catch
                    {
                        // The fields read before a failure keep their new values, and isShape or
                        // isShapeDim may still hold results from an earlier load.
                        v = null; return false;
                    }
                }

                #endregion
            }

            #endregion

            #region Symbol.

            /// <summary>
            /// Symbol styles.
            /// </summary>
            public static class Symbol
            {
                #region CTor.

                static Symbol() { }

                #endregion

                #region Initialize.

                /// <summary>
                /// Initialize(4)
                /// </summary>
                internal static bool Initialize()
                {
                    // Section is the only symbol style loaded. If it fails, Symbol fails, and
                    // through Style so does the whole preference load.
                    if (!Symbol.Section.Initialize()) return false;

                    return true;
                }

                #endregion


                #region Section.

                /// <summary>
                /// Section symbol style.
                /// </summary>
                public static class Section
                {
                    #region Properties.

                    /// <summary>
                    /// Section sizes are held in work units after PrefUnits; the getters scale them
                    /// by the view on each call.
                    /// </summary>
                    private static double Size_;
                    private static double TextSize_;
                    private static double DescriptionTextSize_;

                    #endregion

                    #region Public.

                    public static double Size { get { return RbcrPref.PrefDimension(Size_, true); } }

                    public static double TextSize { get { return RbcrPref.PrefDimension(TextSize_, true); } }

                    public static double DescriptionTextSize { get { return RbcrPref.PrefDimension(DescriptionTextSize_, true); } }

                    #endregion

                    #region Initialize.

                    internal static bool Initialize()
                    {
                        // The symbol iterator is not positioned by name; the default data of the
                        // style is read instead.
                        IRbctDotSymbolStyleIterator v; if (!InitiateContext("RBCT_OBJ_SYMBOL_STYLE_SECTION", out v)) return false;

                        try
                        {
                            IRbctDotData Data = v.GetDefaultData();

                            // Three attributes, looked up by string key, each supply the same
                            // SYMBOL_SIZE parameter: the mark style size, the mark text size and
                            // the description text size.
                            IRbctDotAttribute Attrib = Data.GetAttribute("RBCT_ATT_SECTION_MARK_STYLE", -1);

                            Size_ = RbcrPref.Style.PrefUnits(Attrib.GetDoubleValue(eRBCT_PAR.eRBCT_PARAM_ATTR_SYMBOL_SIZE, -1));

                            Attrib = Data.GetAttribute("RBCT_ATT_SECTION_MARK_TEXT", -1);

                            TextSize_ = RbcrPref.Style.PrefUnits(Attrib.GetDoubleValue(eRBCT_PAR.eRBCT_PARAM_ATTR_SYMBOL_SIZE, -1));

                            Attrib = Data.GetAttribute("RBCT_ATT_SECTION_DESC_TEXT", -1);

                            DescriptionTextSize_ = RbcrPref.Style.PrefUnits(Attrib.GetDoubleValue(eRBCT_PAR.eRBCT_PARAM_ATTR_SYMBOL_SIZE, -1));

                            // Success means all three sizes were read and converted.
                            return true;
                        }
                        catch
                        {
                            // A failure returns false without setting an error code, and the sizes
                            // read before the exception keep their new values.
                            return false;
                        }
                    }

                    #endregion
                }

                #endregion
            }

            #endregion
        }

        #endregion
    }

    /// <summary>
    /// Show how dimension used, work with Autodesk Dialogs.
    /// </summary>
    public static partial class RbcrPref
    {
        /// <summary>
        /// Units.
        /// </summary>
        public static class Units
        {
            #region Units Data.

            /// <summary>
            /// Imperial.
            /// </summary>
            private static bool isImperial_ = false;

            /// <summary>
            /// Notation.
            /// </summary>
            private static ERbcrUnitNotation UnitNotation_ = ERbcrUnitNotation.NotSet;

            /// <summary>
            /// User defined length.
            /// </summary>
            private static ERbcrUnit UserLength_ = ERbcrUnit.MM;

            /// <summary>
            /// User Defined area.
            /// </summary>
            private static ERbcrUnit UserArea_ = ERbcrUnit.CM2;

            /// <summary>
            /// User Defined mass.
            /// </summary>
            private static ERbcrUnit UserMass_ = ERbcrUnit.KG;

            /// <summary>
            /// Work Length.
            /// </summary>
            private static ERbcrUnit WorkLength_ = ERbcrUnit.MM;

            /// <summary>
            /// Cover Length.
            /// </summary>
            private static ERbcrUnit CoverLength_ = ERbcrUnit.MM;

            /// <summary>
            /// Spacing Length.
            /// </summary>
            private static ERbcrUnit SpacingLength_ = ERbcrUnit.MM;

            /// <summary>
            /// Length.
            /// </summary>
            private static ERbcrUnit Length_ = ERbcrUnit.MM;

            /// <summary>
            /// Area.
            /// </summary>
            private static ERbcrUnit Area_ = ERbcrUnit.CM2;

            /// <summary>
            /// Area Db.
            /// </summary>
            private static ERbcrUnit AreaDb_ = ERbcrUnit.CM2;

            /// <summary>
            /// Mass.
            /// </summary>
            private static ERbcrUnit Mass_ = ERbcrUnit.KG;

            /// <summary>
            /// Mass Db.
            /// </summary>
            private static ERbcrUnit MassDb_ = ERbcrUnit.KG;

            /// <summary>
            /// Stress Db.
            /// </summary>
            private static ERbcrUnit StressDbBar_ = ERbcrUnit.N;

            /// <summary>
            /// Stress Db.
            /// </summary>
            private static ERbcrUnit StressDbWireFab_ = ERbcrUnit.N;

            /// <summary>
            /// Length units.
            /// </summary>
            private static List<ERbcrUnit> Unit_Length;

            /// <summary>
            /// Area units.
            /// </summary>
            private static List<ERbcrUnit> Unit_Area;

            /// <summary>
            /// Mass units.
            /// </summary>
            private static List<ERbcrUnit> Unit_Mass;

            /// <summary>
            /// Force units.
            /// </summary>
            private static List<ERbcrUnit> Unit_Force;

            #endregion

            #region Units Public.

            /// <summary>
            /// Imperial.
            /// </summary>
            public static bool isImperial { get { return isImperial_; } }

            /// <summary>
            /// Notation.
            /// </summary>
            public static ERbcrUnitNotation Notation { get { return UnitNotation_; } }

            /// <summary>
            /// User defined length.
            /// </summary>
            public static ERbcrUnit User
            {
                // Before Initialize this returns the MM default; Initialize then sets it to the
                // work length unit.
                get { return UserLength_; }
                set
                { // length.
                    // A value missing from the allowed length list is ignored, and the previous
                    // unit stays.
                    if (Unit_Length.Contains(value)) UserLength_ = value;
                }
            }

            /// <summary>
            /// User defined area.
            /// </summary>
            public static ERbcrUnit UserArea
            {
                // Initialize resets this to the job area unit.
                get { return UserArea_; }
                set
                { // area.
                    // Only units in the allowed area list are accepted; any other value is
                    // ignored.
                    if (Unit_Area.Contains(value)) UserArea_ = value;
                }
            }

            /// <summary>
            /// User defined mass.
            /// </summary>
            public static ERbcrUnit UserMass
            {
                // Initialize resets this to the job mass unit.
                get { return UserMass_; }
                set
                { // mass.
                    // Only units in the allowed mass list are accepted; any other value is
                    // ignored.
                    if (Unit_Mass.Contains(value)) UserMass_ = value;
                }
            }

            /// <summary>
            /// Work length.
            /// </summary>
            public static ERbcrUnit Work { get { return WorkLength_; } }

            /// <summary>
            /// Cover length.
            /// </summary>
            public static ERbcrUnit Cover { get { return CoverLength_; } }

            /// <summary>
            /// Spacing length.
            /// </summary>
            public static ERbcrUnit Spacing { get { return SpacingLength_; } }

            /// <summary>
            /// Length.
            /// </summary>
            public static ERbcrUnit Length { get { return Length_; } }

            /// <summary>
            /// Area.
            /// </summary>
            public static ERbcrUnit Area { get { return Area_; } }

            /// <summary>
            /// Area for database.
            /// </summary>
            public static ERbcrUnit AreaDb { get { return AreaDb_; } }

            /// <summary>
            /// Mass.
            /// </summary>
            public static ERbcrUnit Mass { get { return Mass_; } }

            /// <summary>
            /// Mass for database.
            /// </summary>
            public static ERbcrUnit MassDb { get { return MassDb_; } }

            /// <summary>
            /// Stress for bar database.
            /// </summary>
            public static ERbcrUnit StressDbBar { get { return StressDbBar_; } }

            /// <summary>
            /// Stress for wire fabric database.
            /// </summary>
            public static ERbcrUnit StressDbWireFab { get { return StressDbWireFab_; } }

            #endregion

            #region Selection check.

            /// <summary>
            /// Check if user defined length.
            /// </summary>
            public static bool isLength(ERbcrUnit unit)
            {
                // A null list means Initialize has not run yet, so no unit qualifies.
                if (Unit_Length == null) return false;

                // Membership is exact enum equality; for example, CM counts as a length and CM2
                // does not.
                return Unit_Length.Contains(unit);
            }

            /// <summary>
            /// Check if user defined area.
            /// </summary>
            public static bool isArea(ERbcrUnit unit)
            {
                // No area unit qualifies before Initialize.
                if (Unit_Area == null) return false;

                return Unit_Area.Contains(unit);
            }

            /// <summary>
            /// Check if user defined mass.
            /// </summary>
            public static bool isMass(ERbcrUnit unit)
            {
                // No mass unit qualifies before Initialize.
                if (Unit_Mass == null) return false;

                return Unit_Mass.Contains(unit);
            }

            /// <summary>
            /// Check if user defined force.
            /// </summary>
            public static bool isForce(ERbcrUnit unit)
            {
                // No force unit qualifies before Initialize.
                if (Unit_Force == null) return false;

                // Only N and LBF are in this list, so LB is a mass unit and not a force unit.
                return Unit_Force.Contains(unit);
            }
            #endregion

            #region Labels.

            /// <summary>
            /// Get lengths.
            /// </summary>
            public static bool LabelsLength(out List<string> col)
            {
                // col is null on false. On true it holds the enum names in list order, for example
                // CM, DM, FT, IN, M, MM for lengths.
                col = null;

                if (Unit_Length == null) return false;

                col = new List<string>();

                for (int i = 0; i < Unit_Length.Count; ++i)
                {
                    // Enum ToString gives the member name, which FromString can parse back.
                    col.Add(Unit_Length[i].ToString());
                }

                return true;
            }

            /// <summary>
            /// Get areas.
            /// </summary>
            public static bool LabelsArea(out List<string> col)
            {
                // col is null until the area list exists.
                col = null;

                if (Unit_Area == null) return false;

                col = new List<string>();

                for (int i = 0; i < Unit_Area.Count; ++i)
                {
                    col.Add(Unit_Area[i].ToString());
                }

                return true;
            }

            /// <summary>
            /// Get masses.
            /// </summary>
            public static bool LabelsMass(out List<string> col)
            {
                // col is null until the mass list exists.
                col = null;

                if (Unit_Mass == null) return false;

                col = new List<string>();

                for (int i = 0; i < Unit_Mass.Count; ++i)
                {
                    col.Add(Unit_Mass[i].ToString());
                }

                return true;
            }

            /// <summary>
            /// Get forces.
            /// </summary>
            public static bool LabelsForce(out List<string> col)
            {
                // col is null until the force list exists.
                col = null;

                if (Unit_Force == null) return false;

                col = new List<string>();

                for (int i = 0; i < Unit_Force.Count; ++i)
                {
                    col.Add(Unit_Force[i].ToString());
                }

                return true;
            }

            /// <summary>
            /// Get all units.
            /// </summary>
            public static bool Labels(out List<string> col)
            {
                // col is always a new list, so a caller gets an empty list rather than null when
                // no unit list has been loaded.
                col = new List<string>();

                try
                {
                    List<string> list; // Lengths.

                    // Groups are appended in the order lengths, areas, masses, forces. A group
                    // whose list is null is skipped, so the result can be partial while true is
                    // still returned.
                    if (LabelsLength(out list )) col.AddRange(list);

                    // Areas.

                    if (LabelsArea(out list)) col.AddRange(list);

                    // Mass.

                    if (LabelsMass(out list)) col.AddRange(list);

                    // Force.

                    if (LabelsForce(out list)) col.AddRange(list);

                    return true;
                }
                catch
                {
                    // On an exception, col keeps whatever groups were appended before the failure.
                    return false;
                }
            }

            #endregion

            #region Convert to Types.

            /// <summary>
            /// Convert string to ERbcrUnit.
            /// </summary>
            /// <returns>Convertion succeded. Enum.NotSet otherwise.</returns>
            public static ERbcrUnit FromString(string name)
            {
                try
                {
                    // Enum.Parse is case-sensitive here, so "mm" fails and returns NotSet while
                    // "MM" succeeds. A numeric string parses to that number even when no member
                    // has it.
                    return (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), name);
                }
                catch
                {
                    // Null, empty or unknown names throw inside Parse and end up as NotSet.
                    return ERbcrUnit.NotSet;
                }
            }

            #endregion

            #region Initialize.

            /// <summary>
            /// Units Initialize(3).
            /// </summary>
            internal static bool Initialize()
            {
                // There is no try/catch: a unit name that Enum.Parse cannot map throws out of this
                // method and out of RbcrPref.Initialize.
                if (RbcrSys.Solradex == null) return false;

                IRbctDotUnitUtil UnitUtil = RbcrSys.Solradex.GetUnitUtil(eRBCT_APPLICATION.eRBCT_APP_RBCR);

                if (UnitUtil == null) return false;

                // Imperial mode is read first because it picks the notation here and, in
                // Style.PrefUnits, the source unit of style sizes.
                isImperial_ = UnitUtil.IsImperialUnitModeOn();

                IRbcrDotJobSettings jobSetting = RbcrSys.Solradex.GetReinforcementJobSettings();

                if (jobSetting == null)
                {
                    // A null job settings object records CanNotInitializeJobSettings. Imperial
                    // mode is already set by then.
                    RbcrError.Code = ERbcrErrorCode.CanNotInitializeJobSettings; return false;
                }

                // The dimension attribute supplies both the imperial notation flag and the work
                // length name.
                IRbcrDotAttribute Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_DIMENSION, -1);

                // Notation and Work units.

                if (!isImperial) UnitNotation_ = ERbcrUnitNotation.Decimal;
                else
                {
                    // In imperial mode a special-length flag of 0 selects Architectural and any
                    // other value Engeenering. Metric mode is always Decimal.
                    if (0 == Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_SPECIAL, -1))
                        UnitNotation_ = ERbcrUnitNotation.Architectural;
                    else
                        UnitNotation_ = ERbcrUnitNotation.Engeenering;
                }

                // Each unit name is upper-cased, passed through ConvToEnumNumbers and parsed as an
                // ERbcrUnit name; for example, "cm" becomes "CM" and parses to ERbcrUnit.CM.
                ERbcrUnit currUnit =
                    (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit),
                    ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                // The work length drives Display's line type scale, Style.PrefUnits and AreaDb.
                WorkLength_ = currUnit;

                // The user length is reset to the work unit on every initialize, which discards
                // any earlier assignment through User.
                UserLength_ = WorkLength_;

                // Cover, spacing and length units each come from their own attribute but use the
                // same name parameter.
                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_COVER, -1);

                CoverLength_ =
                    (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit),
                    ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_SPACING, -1);

                SpacingLength_ =
                    (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit),
                    ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_LENGTH, -1);

                Length_ =
                    (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit),
                    ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                Attrib =
                   jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_AREA, -1);

                // The area and mass units are read with the same name parameter as lengths, each
                // from its own attribute.
                Area_ = (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                // The user area and mass are reset to the job units in the same way as the user
                // length.
                UserArea_ = Area;

                Attrib =
                   jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_MASS, -1);

                Mass_ = (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), ConvToEnumNumbers(Attrib.GetStringValue(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, -1).ToUpper()));

                UserMass_ = Mass;

                // Database units are derived after Work is set, because AreaDb follows the work
                // length.
                CreateItUnit();

                // The allowed-unit lists used by the user setters, the is-checks and the Labels
                // methods are rebuilt on each initialize.
                InitUnit_Length();
                InitUnit_Area();
                InitUnit_Mass();
                InitUnit_Force();

                return true;
            }

            /// <summary>
            /// Fills the database units from the bar and net norm database controls. Names go
            /// through the same upper-case, ConvToEnumNumbers and Enum.Parse path as the job units,
            /// with no try/catch.
            /// </summary>
            private static void CreateItUnit()
            {
                IRbcrDotBarNormDbCtrl BarCtrl = RbcrSys.RbcrService.CreateBarNormDbCtrl();

                // The bar database mass unit is parsed from the name the control reports.
                MassDb_ = (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), ConvToEnumNumbers(BarCtrl.MassUnit().ToUpper()));

                StressDbBar_ = (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), ConvToEnumNumbers(BarCtrl.StressUnit().ToUpper()));

                // A bar stress unit that parses as the mass unit LB is swapped for the force unit
                // LBF. The wire fabric stress below gets no such swap.
                if (StressDbBar_ == ERbcrUnit.LB) StressDbBar_ = ERbcrUnit.LBF;

                // The database area follows the work length; for example, work unit CM gives CM2.
                AreaDb_ = GetAreaUnitByLength(Work);


                IRbcrDotNetNormDbCtrl NetNormDbCtrl = RbcrSys.RbcrService.CreateNetNormDbCtrl();

                // The wire fabric stress unit comes from a separate net norm database control and
                // is kept exactly as parsed.
                StressDbWireFab_ = (ERbcrUnit)Enum.Parse(typeof(ERbcrUnit), ConvToEnumNumbers(NetNormDbCtrl.StressUnit().ToUpper()));
            }

            /// <summary>
            /// Maps each metric or imperial length unit to its square unit; every other unit gives
            /// NotSet.
            /// </summary>
            private static ERbcrUnit GetAreaUnitByLength(ERbcrUnit unit)
            {
                if (unit == ERbcrUnit.MM) return ERbcrUnit.MM2;

                if (unit == ERbcrUnit.CM) return ERbcrUnit.CM2;

                if (unit == ERbcrUnit.DM) return ERbcrUnit.DM2;

                if (unit == ERbcrUnit.M) return ERbcrUnit.M2;

                if (unit == ERbcrUnit.IN) return ERbcrUnit.IN2;

                if (unit == ERbcrUnit.FT) return ERbcrUnit.FT2;

                return ERbcrUnit.NotSet;
            }

            #region Init unit's colections.

            private static void InitUnit_Length()
            {
                // A fresh list replaces the old one on each initialize, so repeated calls add no
                // duplicates.
                Unit_Length = new List<ERbcrUnit>();

                Unit_Length.Add(ERbcrUnit.CM);
                Unit_Length.Add(ERbcrUnit.DM);
                Unit_Length.Add(ERbcrUnit.FT);
                Unit_Length.Add(ERbcrUnit.IN);
                Unit_Length.Add(ERbcrUnit.M);
                Unit_Length.Add(ERbcrUnit.MM);
            }

            private static void InitUnit_Area()
            {
                // A fresh area list replaces the previous one on each initialize.
                Unit_Area = new List<ERbcrUnit>();

                Unit_Area.Add(ERbcrUnit.CM2);
                Unit_Area.Add(ERbcrUnit.DM2);
                Unit_Area.Add(ERbcrUnit.FT2);
                Unit_Area.Add(ERbcrUnit.IN2);
                Unit_Area.Add(ERbcrUnit.M2);
                Unit_Area.Add(ERbcrUnit.MM2);
            }

            private static void InitUnit_Mass()
            {
                // A fresh mass list replaces the previous one on each initialize.
                Unit_Mass = new List<ERbcrUnit>();

                Unit_Mass.Add(ERbcrUnit.KG);
                Unit_Mass.Add(ERbcrUnit.LB);
                Unit_Mass.Add(ERbcrUnit.T);
                Unit_Mass.Add(ERbcrUnit.USTONS);
            }

            private static void InitUnit_Force()
            {
                // A fresh force list replaces the previous one on each initialize.
                Unit_Force = new List<ERbcrUnit>();

                Unit_Force.Add(ERbcrUnit.N);
                Unit_Force.Add(ERbcrUnit.LBF);
            }

            #endregion

            /// <summary>
            /// Convert Cyrillic letters of a unit name to Latin ones.
            /// </summary>
            /// <param name="Name">Unit name.</param>
            /// <returns>Name in Latin letters.</returns>
            private static string ConvToEnumNumbers(string Name)
            {
                // Null passes through as null.
                if (null == Name) return null;

                // Substring over the full length yields a string equal to Name, and the Replace
                // calls below work on it.
                string Buff = Name.Substring(0, Name.Length);

                // Each pair maps one code point to a lower-case Latin letter and another to its
                // upper-case form, so the result can match the Latin member names in Enum.Parse.
                // Characters not listed are left unchanged.
                Buff = Buff.Replace(char.ConvertFromUtf32(1084), "m");
                Buff = Buff.Replace(char.ConvertFromUtf32(1052), "M");

                Buff = Buff.Replace(char.ConvertFromUtf32(1089), "c");
                Buff = Buff.Replace(char.ConvertFromUtf32(1057), "C");

                Buff = Buff.Replace(char.ConvertFromUtf32(1082), "k");
                Buff = Buff.Replace(char.ConvertFromUtf32(1050), "K");

                Buff = Buff.Replace(char.ConvertFromUtf32(1075), "g");
                Buff = Buff.Replace(char.ConvertFromUtf32(1043), "G");

                Buff = Buff.Replace(char.ConvertFromUtf32(1080), "i");
                Buff = Buff.Replace(char.ConvertFromUtf32(1048), "I");

                Buff = Buff.Replace(char.ConvertFromUtf32(1085), "n");
                Buff = Buff.Replace(char.ConvertFromUtf32(1053), "N");

                Buff = Buff.Replace(char.ConvertFromUtf32(1092), "f");
                Buff = Buff.Replace(char.ConvertFromUtf32(1060), "F");

                Buff = Buff.Replace(char.ConvertFromUtf32(1090), "t");
                Buff = Buff.Replace(char.ConvertFromUtf32(1058), "T");

                // Returns the name with every listed code point replaced.
                return Buff;
            }

            #endregion
        }

        /// <summary>
        /// Precisions.
        /// </summary>
        public static class UnitsPrec
        {
            #region Precisions Data.
            
            /// <summary>
            /// Cover.
            /// </summary>
            private static int CoverPrec = 0;

            /// <summary>
            /// Spacing.
            /// </summary>
            private static int SpacingPrec = 0;

            /// <summary>
            /// Length.
            /// </summary>
            private static int LengthPrec = 0;

            /// <summary>
            /// Area.
            /// </summary>
            private static int AreaPrec = 2;

            /// <summary>
            /// Mass.
            /// </summary>
            private static int MassPrec = 3;

            #endregion

            #region Precisions Public.
            
            /// <summary>
            /// Cover.
            /// </summary>
            public static int Cover { get { return CoverPrec; } }

            /// <summary>
            /// Spacing.
            /// </summary>
            public static int Spacing { get { return SpacingPrec; } }

            /// <summary>
            /// Length.
            /// </summary>
            public static int Length { get { return LengthPrec; } }

            /// <summary>
            /// Area.
            /// </summary>
            public static int Area { get { return AreaPrec; } }

            /// <summary>
            /// Mass.
            /// </summary>
            public static int Mass { get { return MassPrec; } }

            #endregion

            #region Initialize.

            /// <summary>
            /// UnitsPrec Initialize(4).
            /// </summary>
            internal static bool Initialize()
            {
                // The field defaults 0, 0, 0, 2 and 3 stay in force until this method runs. There
                // is no try/catch, so a failing attribute read propagates to the caller.
                if (RbcrSys.Solradex == null) return false;

                IRbcrDotJobSettings jobSetting = RbcrSys.Solradex.GetReinforcementJobSettings();

                if (jobSetting == null)
                {
                    // A null job settings object records CanNotInitializeJobSettings and leaves
                    // every precision unchanged.
                    RbcrError.Code = ERbcrErrorCode.CanNotInitializeJobSettings; return false;
                }

                // Each precision is the ACCURACY parameter of the matching unit attribute, the
                // same attributes Units.Initialize reads unit names from.
                IRbcrDotAttribute Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_COVER, -1);

                // Stored as read, with no range applied.
                CoverPrec = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_ACCURACY, -1);

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_SPACING, -1);

                SpacingPrec = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_ACCURACY, -1);

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_LENGTH, -1);

                LengthPrec = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_ACCURACY, -1);

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_AREA, -1);

                AreaPrec = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_ACCURACY, -1);

                Attrib = jobSetting.Units.GetAttribute(eRBCR_ATT.eRBCR_ATTRIB_UNITS_MASS, -1);

                MassPrec = Attrib.GetLongValue(eRBCR_PAR.eRBCR_PARAM_UNITS_ACCURACY, -1);

                // True once all five precisions have been read.
                return true;
            }

            #endregion
        }
    }
}
