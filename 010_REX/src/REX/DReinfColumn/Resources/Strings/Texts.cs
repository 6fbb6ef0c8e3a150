/*
 * Every accessor reads one resource string through Get, passing a key that equals the accessor's
 * own name. The ResourceManager is created on first use and then reused for every lookup. Culture
 * picks the language, and a null Culture leaves the choice to the thread's current UI culture. Get
 * returns null both for a name the resources lack and when no resources are found at all, so
 * callers must handle null.
 */
namespace REX.DReinfColumn.Resources.Strings
{
    /// <summary>
    /// The texts of the column-reinforcement extension, read by name from the string resources
    /// "REX.DReinfColumn.Resources.Strings.Texts" of this assembly in the culture set in
    /// <see cref="Culture"/> (null when the resources lack the name).
    /// </summary>
    internal class Texts
    {
        /// <summary>
        /// Stays null until the ResourceManager property is first read; it is never reset
        /// afterwards.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;

        internal Texts()
        {
        }

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // Created on first access from the base name and this assembly; for a given
                // culture, the culture's satellite resources are searched before the neutral ones,
                // as ResourceManager does.
                if (object.ReferenceEquals(resourceMan, null))
                    resourceMan = new global::System.Resources.ResourceManager("REX.DReinfColumn.Resources.Strings.Texts", typeof(Texts).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// Setting this forces one language for every text; the value is read on each lookup, so a
        /// change applies from the next accessor call.
        /// </summary>
        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        private static string Get(string name)
        {
            try
            {
                // GetString returns null for a key found in no resource set along the culture
                // fallback chain.
                return ResourceManager.GetString(name, Culture);
            }
            catch (global::System.Resources.MissingManifestResourceException)
            {
                // The exception is raised when neither the culture's resources nor the neutral
                // ones exist, and it is turned into the same null as a missing key.
                return null;
            }
        }

        /// <summary>
        /// The key is the method name written as a literal, so renaming either the accessor or the
        /// resource entry breaks the lookup silently and it returns null.
        /// </summary>
        internal static string AreaParamAlongB()
        {
            return Get("AreaParamAlongB");
        }

        internal static string AreaParamAlongH()
        {
            return Get("AreaParamAlongH");
        }

        internal static string AreaParamGlobal()
        {
            return Get("AreaParamGlobal");
        }

        internal static string AreaPosition()
        {
            return Get("AreaPosition");
        }

        internal static string AreaTheorAlongB()
        {
            return Get("AreaTheorAlongB");
        }

        internal static string AreaTheorAlongH()
        {
            return Get("AreaTheorAlongH");
        }

        internal static string AreaTheorGlobal()
        {
            return Get("AreaTheorGlobal");
        }

        internal static string ComboNull()
        {
            return Get("ComboNull");
        }

        internal static string EmptyMaterial()
        {
            return Get("EmptyMaterial");
        }

        /// <summary>
        /// Every message accessor is looked up afresh on each call rather than cached here, so the
        /// text follows any Culture change made meanwhile.
        /// </summary>
        internal static string ErrorBarNormMismatched()
        {
            return Get("ErrorBarNormMismatched");
        }

        internal static string ErrorBarsGener()
        {
            return Get("ErrorBarsGener");
        }

        internal static string ErrorCheckGeom()
        {
            return Get("ErrorCheckGeom");
        }

        internal static string ErrorCheckReinf()
        {
            return Get("ErrorCheckReinf");
        }

        internal static string ErrorCopyPaste()
        {
            return Get("ErrorCopyPaste");
        }

        internal static string ErrorCsvData()
        {
            return Get("ErrorCsvData");
        }

        internal static string ErrorDowelGener()
        {
            return Get("ErrorDowelGener");
        }

        internal static string ErrorElement()
        {
            return Get("ErrorElement");
        }

        internal static string ErrorElementSpan()
        {
            return Get("ErrorElementSpan");
        }

        internal static string ErrorGeomTapered()
        {
            return Get("ErrorGeomTapered");
        }

        internal static string ErrorLoadFilesData()
        {
            return Get("ErrorLoadFilesData");
        }

        internal static string ErrorReinforcementInfo()
        {
            return Get("ErrorReinforcementInfo");
        }

        internal static string ErrorSelect()
        {
            return Get("ErrorSelect");
        }

        internal static string ErrorSelectType()
        {
            return Get("ErrorSelectType");
        }

        internal static string ErrorSlantedColumn()
        {
            return Get("ErrorSlantedColumn");
        }

        internal static string ErrorStirrupGener()
        {
            return Get("ErrorStirrupGener");
        }

        internal static string ErrorTypeReinfHook()
        {
            return Get("ErrorTypeReinfHook");
        }

        internal static string ErrorTypeReinfShape()
        {
            return Get("ErrorTypeReinfShape");
        }

        internal static string ErrorWrongSection()
        {
            return Get("ErrorWrongSection");
        }

        internal static string FormTypeMaterialNull()
        {
            return Get("FormTypeMaterialNull");
        }

        internal static string GeometryDefinitionTitle()
        {
            return Get("GeometryDefinitionTitle");
        }

        /// <summary>
        /// ListType1 to ListType6 are six separate keys, and no code builds a key from an index, so
        /// adding a seventh needs both a resource entry and an accessor.
        /// </summary>
        internal static string ListType1()
        {
            return Get("ListType1");
        }

        internal static string ListType2()
        {
            return Get("ListType2");
        }

        internal static string ListType3()
        {
            return Get("ListType3");
        }

        internal static string ListType4()
        {
            return Get("ListType4");
        }

        internal static string ListType5()
        {
            return Get("ListType5");
        }

        internal static string ListType6()
        {
            return Get("ListType6");
        }

        internal static string MountAlphabetic()
        {
            return Get("MountAlphabetic");
        }

        internal static string MountAngle()
        {
            return Get("MountAngle");
        }

        internal static string MountCategorized()
        {
            return Get("MountCategorized");
        }

        internal static string MountConstruction()
        {
            return Get("MountConstruction");
        }

        internal static string MountDimensions()
        {
            return Get("MountDimensions");
        }

        internal static string MountFace()
        {
            return Get("MountFace");
        }

        internal static string MountFamily()
        {
            return Get("MountFamily");
        }

        internal static string MountInstanceDlg()
        {
            return Get("MountInstanceDlg");
        }

        internal static string MountType()
        {
            return Get("MountType");
        }

        internal static string MountTypeDlg()
        {
            return Get("MountTypeDlg");
        }

        internal static string MountX()
        {
            return Get("MountX");
        }

        internal static string MountY()
        {
            return Get("MountY");
        }

        /// <summary>
        /// Like the other accessors, this one has no fallback text, so a missing entry reaches the
        /// caller as null.
        /// </summary>
        internal static string MsgGridDataRemove()
        {
            return Get("MsgGridDataRemove");
        }

        internal static string MsgRegionalSettingsDiffer()
        {
            return Get("MsgRegionalSettingsDiffer");
        }

        internal static string MsgRobotCouldNotReadRexFile()
        {
            return Get("MsgRobotCouldNotReadRexFile");
        }

        internal static string MsgRobotGetGeometryFromRxd()
        {
            return Get("MsgRobotGetGeometryFromRxd");
        }

        internal static string NameColumn()
        {
            return Get("NameColumn");
        }

        internal static string NameHook()
        {
            return Get("NameHook");
        }

        internal static string ProgressDelete()
        {
            return Get("ProgressDelete");
        }

        internal static string ProgressExport()
        {
            return Get("ProgressExport");
        }

        internal static string ProgressGenerated()
        {
            return Get("ProgressGenerated");
        }

        internal static string ProgressHeader()
        {
            return Get("ProgressHeader");
        }

        internal static string RebarDescAddBar()
        {
            return Get("RebarDescAddBar");
        }

        internal static string RebarDescArbitBar()
        {
            return Get("RebarDescArbitBar");
        }

        internal static string RebarDescArbitStir()
        {
            return Get("RebarDescArbitStir");
        }

        internal static string RebarDescMainBar()
        {
            return Get("RebarDescMainBar");
        }

        internal static string RebarDescStirrups()
        {
            return Get("RebarDescStirrups");
        }

        internal static string RexCsvFilter()
        {
            return Get("RexCsvFilter");
        }

        internal static string RexModuleDescription()
        {
            return Get("RexModuleDescription");
        }

        internal static string RobotVersionInfo()
        {
            return Get("RobotVersionInfo");
        }

        internal static string StandardBar()
        {
            return Get("StandardBar");
        }

        /// <summary>
        /// No code lists the keys, so a resource entry can be read only through an accessor written
        /// for it here.
        /// </summary>
        internal static string StirrupTie()
        {
            return Get("StirrupTie");
        }
    }
}
