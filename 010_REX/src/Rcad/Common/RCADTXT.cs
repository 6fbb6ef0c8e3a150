/*
 * Supplies the drawing tools' texts by looking them up by name in the string resources embedded in
 * this assembly. Every public member passes one fixed key to Get, which asks a ResourceManager
 * that is built on first use and reused after that, and it uses whatever culture Culture holds at
 * that moment. A key the resources lack comes back as null instead of throwing, and so does every
 * key when the whole resource set is missing, so callers must cope with null texts. Only the
 * manager is kept, so each access repeats the lookup.
 */
namespace Rcad.Common
{
    /// <summary>
    /// The texts of the drawing tools, read by name from the string resources
    /// "Rcad.Common.RCADTXT" of this assembly (null when the resources lack the name).
    /// </summary>
    public static class RCADTXT
    {
        /// <summary>
        /// Stays null until ResourceManager is first read, so loading the class alone touches no
        /// resources; from then on every lookup shares this one instance.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;

        /// <summary>
        /// Handed to every lookup. While it is null, GetString uses the current thread's UI
        /// culture. Setting it forces one language for all texts, and keys that the chosen culture
        /// lacks fall back to the neutral resources.
        /// </summary>
        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The base name must match the manifest name of the embedded resources exactly. A
                // mismatch does not fail here; instead every later Get ends in the catch below and
                // returns null.
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Rcad.Common.RCADTXT", typeof(RCADTXT).Assembly);
                return resourceMan;
            }
        }

        private static string Get(string name)
        {
            try
            {
                // GetString returns null for a name that is absent, and the catch turns a missing
                // resource set into null as well, so both cases look the same to callers. Other
                // exceptions still propagate, such as the one thrown when the named resource is
                // not a string.
                return ResourceManager.GetString(name, Culture);
            }
            catch (global::System.Resources.MissingManifestResourceException)
            {
                return null;
            }
        }

        /// <summary>
        /// Some texts are properties and others are methods. Both forms do the same single lookup,
        /// so the choice changes only how the caller writes the access.
        /// </summary>
        public static string ACADGROUP
        {
            get { return Get("ACADGROUP"); }
        }

        /// <summary>
        /// This member, like most below, uses a key spelled exactly like its own name. Renaming the
        /// member leaves the lookup working, but renaming the resource entry requires changing the
        /// string here too.
        /// </summary>
        public static string ApUEbwkZfw()
        {
            return Get("ApUEbwkZfw");
        }

        public static string BOUNDARY_ERROR
        {
            get { return Get("BOUNDARY_ERROR"); }
        }

        /// <summary>
        /// The key passed to Get differs from the member name, so searching the resources for the
        /// member name finds nothing. The key here and the resource entry must be changed together.
        /// </summary>
        public static string BarShapeError()
        {
            return Get("BsS5SJPWG");
        }

        public static string CloseQuestion()
        {
            return Get("CloseQuestion");
        }

        public static string CreateBarsCages()
        {
            return Get("CreateBarsCages");
        }

        public static string CreateBarsLatereals()
        {
            return Get("CreateBarsLatereals");
        }

        public static string CreateBarsLongitudinalAndStirrups()
        {
            return Get("CreateBarsLongitudinalAndStirrups");
        }

        public static string CreateBarsLowers()
        {
            return Get("CreateBarsLowers");
        }

        public static string CreateBarsMiddle()
        {
            return Get("CreateBarsMiddle");
        }

        public static string CreateBarsTops()
        {
            return Get("CreateBarsTops");
        }

        public static string CreateFailText()
        {
            return Get("CreateFailText");
        }

        public static string CreatePatch()
        {
            return Get("CreatePatch");
        }

        public static string CreateReportatSurfacing()
        {
            return Get("CreateReportatSurfacing");
        }

        public static string CreatingGeometry()
        {
            return Get("CreatingGeometry");
        }

        public static string CreatingReinforcement()
        {
            return Get("CreatingReinforcement");
        }

        public static string D4OEddYtPQ()
        {
            return Get("D4OEddYtPQ");
        }

        public static string DCjEPAvtCS()
        {
            return Get("DCjEPAvtCS");
        }

        public static string DrawingDimsSchedules()
        {
            return Get("DrawingDimsSchedules");
        }

        public static string ElementMark()
        {
            return Get("ElementMark");
        }

        public static string ElementTypeText()
        {
            return Get("ElementTypeText");
        }

        public static string ErrorServerError()
        {
            return Get("ErrorServerError");
        }

        public static string ExceptionString()
        {
            return Get("ExceptionString");
        }

        public static string F4IAGPH1KL()
        {
            return Get("F4IAGPH1KL");
        }

        public static string Finishing()
        {
            return Get("Finishing");
        }

        public static string GYqFF0YY9()
        {
            return Get("GYqFF0YY9");
        }

        public static string GeometryMissingText()
        {
            return Get("GeometryMissingText");
        }

        public static string GetErrorText()
        {
            return Get("GetErrorText");
        }

        /// <summary>
        /// The key differs from the member name here as well. The resource file must keep this key
        /// even if the member is renamed.
        /// </summary>
        public static string ErrorPrefix()
        {
            return Get("Gt30hwR9F");
        }

        /// <summary>
        /// The key differs from the name, just as for ErrorPrefix. Only this string ties the member
        /// to its entry in the resources.
        /// </summary>
        public static string ElementEditError()
        {
            return Get("HUjrRxHYu");
        }

        public static string IniProduction()
        {
            return Get("IniProduction");
        }

        public static string JkCEFErVaT()
        {
            return Get("JkCEFErVaT");
        }

        public static string M8nASJCXSP()
        {
            return Get("M8nASJCXSP");
        }

        public static string NO_ACAD_OBJ
        {
            get { return Get("NO_ACAD_OBJ"); }
        }

        public static string NO_RCAD_OBJ
        {
            get { return Get("NO_RCAD_OBJ"); }
        }

        public static string OBJECT_DoNot_EXIST
        {
            get { return Get("OBJECT_DoNot_EXIST"); }
        }

        public static string Preparing()
        {
            return Get("Preparing");
        }

        /// <summary>
        /// QuantityPrefix reads a key equal to its name, unlike ElementQuantityPrefix further down,
        /// which uses an unrelated key. The two are separate entries in the resources.
        /// </summary>
        public static string QuantityPrefix()
        {
            return Get("QuantityPrefix");
        }

        public static string Qy2AMuO0sj()
        {
            return Get("Qy2AMuO0sj");
        }

        public static string RCAD_EXCEPTION
        {
            get { return Get("RCAD_EXCEPTION"); }
        }

        public static string StepAxes()
        {
            return Get("StepAxes");
        }

        public static string StepBarDistribution()
        {
            return Get("StepBarDistribution");
        }

        public static string StepBars()
        {
            return Get("StepBars");
        }

        public static string StepDescriptionSetup()
        {
            return Get("StepDescriptionSetup");
        }

        public static string StepDescriptions()
        {
            return Get("StepDescriptions");
        }

        public static string StepDowels()
        {
            return Get("StepDowels");
        }

        public static string StepElement()
        {
            return Get("StepElement");
        }

        public static string StepFinish()
        {
            return Get("StepFinish");
        }

        public static string StepFormwork()
        {
            return Get("StepFormwork");
        }

        public static string StepLayout()
        {
            return Get("StepLayout");
        }

        public static string StepPulledBars()
        {
            return Get("StepPulledBars");
        }

        public static string StepStirrupZones()
        {
            return Get("StepStirrupZones");
        }

        public static string StepStirrups()
        {
            return Get("StepStirrups");
        }

        public static string StepTable()
        {
            return Get("StepTable");
        }

        /// <summary>
        /// This is a property, like ACADGROUP. It does its lookup on each read and keeps no copy,
        /// so a change to Culture shows up on the next read.
        /// </summary>
        public static string TOTAL
        {
            get { return Get("TOTAL"); }
        }

        public static string TPiGlAehh()
        {
            return Get("TPiGlAehh");
        }

        public static string TRASH
        {
            get { return Get("TRASH"); }
        }

        public static string Uc8EhxV3sJ()
        {
            return Get("Uc8EhxV3sJ");
        }

        public static string UoEZH0StT()
        {
            return Get("UoEZH0StT");
        }

        /// <summary>
        /// The key differs from the member name, so the pairing with its resource entry rests on
        /// this string alone.
        /// </summary>
        public static string ElementQuantityPrefix()
        {
            return Get("Vocg6axsT");
        }

        public static string VrMAEe9K7m()
        {
            return Get("VrMAEe9K7m");
        }

        public static string YXeAyQmkkC()
        {
            return Get("YXeAyQmkkC");
        }

        public static string Z5jEy6qq6c()
        {
            return Get("Z5jEy6qq6c");
        }

        public static string ZgoES3jYFh()
        {
            return Get("ZgoES3jYFh");
        }

        public static string e9uED99hZu()
        {
            return Get("e9uED99hZu");
        }

        /// <summary>
        /// GroupEditorError, ObjectNotDrawn and PositionPrefix each read a key unlike their names.
        /// Keep these strings in step with the resource entries when either side changes.
        /// </summary>
        public static string GroupEditorError()
        {
            return Get("fOLUSKDVX");
        }

        public static string ObjectNotDrawn()
        {
            return Get("fl6wrQfQv");
        }

        public static string PositionPrefix()
        {
            return Get("gk1QgCS0b");
        }

        public static string iBnE71YUvn()
        {
            return Get("iBnE71YUvn");
        }

        public static string lnnE5Z4MKc()
        {
            return Get("lnnE5Z4MKc");
        }

        public static string mLsApq1jWy()
        {
            return Get("mLsApq1jWy");
        }

        public static string mfckOM3cK()
        {
            return Get("mfckOM3cK");
        }

        public static string n1SECaIauX()
        {
            return Get("n1SECaIauX");
        }

        public static string nypaolslB()
        {
            return Get("nypaolslB");
        }

        public static string r0eANDwkUi()
        {
            return Get("r0eANDwkUi");
        }

        public static string s92AWaw6RW()
        {
            return Get("s92AWaw6RW");
        }

        public static string tg()
        {
            return Get("tg");
        }

        public static string vTqupQDde()
        {
            return Get("vTqupQDde");
        }

        public static string wZiAV40Vn6()
        {
            return Get("wZiAV40Vn6");
        }

        /// <summary>
        /// Like every member, this returns null for a missing key. Concatenating the result at a
        /// caller then simply leaves that part out, while calling a member on it, such as Length,
        /// throws NullReferenceException.
        /// </summary>
        public static string xMjAh96ELZ()
        {
            return Get("xMjAh96ELZ");
        }

        public static string yd()
        {
            return Get("yd");
        }

        public static string ye()
        {
            return Get("ye");
        }
    }
}
