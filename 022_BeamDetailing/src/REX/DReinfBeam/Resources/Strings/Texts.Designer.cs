namespace REX.DReinfBeam.Resources.Strings {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Texts {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Texts() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DReinfBeam.Resources.Strings.Texts", typeof(Texts).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string AreaParamBottom() {
            {
                return ResourceManager.GetString("Area_Param_Bottom", resourceCulture);
            }
        }
        
        internal static string AreaParamTop() {
            {
                return ResourceManager.GetString("Area_Param_Top", resourceCulture);
            }
        }
        
        internal static string AreaPosition() {
            {
                return ResourceManager.GetString("Area_Position", resourceCulture);
            }
        }
        
        internal static string AreaTheorBottom() {
            {
                return ResourceManager.GetString("Area_Theor_Bottom", resourceCulture);
            }
        }
        
        internal static string AreaTheorTop() {
            {
                return ResourceManager.GetString("Area_Theor_Top", resourceCulture);
            }
        }
        
        internal static string ComboNull() {
            {
                return ResourceManager.GetString("ComboNull", resourceCulture);
            }
        }
        
        internal static string DemoVersionInfo() {
            {
                return ResourceManager.GetString("DemoVersionInfo", resourceCulture);
            }
        }
        
        internal static string EmptyMaterial() {
            {
                return ResourceManager.GetString("EmptyMaterial", resourceCulture);
            }
        }
        
        internal static string ErrNo2Supports() {
            {
                return ResourceManager.GetString("ErrNo2Supports", resourceCulture);
            }
        }
        
        internal static string ErrorCsvPaste() {
            {
                return ResourceManager.GetString("Error_CsvPaste", resourceCulture);
            }
        }
        
        internal static string ErrorAddConstrGener() {
            {
                return ResourceManager.GetString("ErrorAddConstrGener", resourceCulture);
            }
        }
        
        internal static string ErrorBarMngrBarMoved() {
            {
                return ResourceManager.GetString("ErrorBarMngrBarMoved", resourceCulture);
            }
        }
        
        internal static string ErrorBarMngrBottomTooMany() {
            {
                return ResourceManager.GetString("ErrorBarMngrBottomTooMany", resourceCulture);
            }
        }
        
        internal static string ErrorBarMngrDisposition() {
            {
                return ResourceManager.GetString("ErrorBarMngrDisposition", resourceCulture);
            }
        }
        
        internal static string ErrorBarMngrTopTooMany() {
            {
                return ResourceManager.GetString("ErrorBarMngrTopTooMany", resourceCulture);
            }
        }
        
        internal static string ErrorBarNormMismatched() {
            {
                return ResourceManager.GetString("ErrorBarNormMismatched", resourceCulture);
            }
        }
        
        internal static string ErrorBarsAddBotGener() {
            {
                return ResourceManager.GetString("ErrorBarsAddBotGener", resourceCulture);
            }
        }
        
        internal static string ErrorBarsAddTopGener() {
            {
                return ResourceManager.GetString("ErrorBarsAddTopGener", resourceCulture);
            }
        }
        
        internal static string ErrorBarsBotGener() {
            {
                return ResourceManager.GetString("ErrorBarsBotGener", resourceCulture);
            }
        }
        
        internal static string ErrorBarsTopGener() {
            {
                return ResourceManager.GetString("ErrorBarsTopGener", resourceCulture);
            }
        }
        
        internal static string ErrorCheckGeom() {
            {
                return ResourceManager.GetString("ErrorCheckGeom", resourceCulture);
            }
        }
        
        internal static string ErrorCheckReinf() {
            {
                return ResourceManager.GetString("ErrorCheckReinf", resourceCulture);
            }
        }
        
        internal static string ErrorCopyPaste() {
            {
                return ResourceManager.GetString("ErrorCopyPaste", resourceCulture);
            }
        }
        
        internal static string ErrorCrossSectionRotation() {
            {
                return ResourceManager.GetString("ErrorCrossSectionRotation", resourceCulture);
            }
        }
        
        internal static string ErrorElement() {
            {
                return ResourceManager.GetString("ErrorElement", resourceCulture);
            }
        }
        
        internal static string ErrorElementGeom() {
            {
                return ResourceManager.GetString("ErrorElementGeom", resourceCulture);
            }
        }
        
        internal static string ErrorElementSpan() {
            {
                return ResourceManager.GetString("ErrorElementSpan", resourceCulture);
            }
        }
        
        internal static string ErrorGeomInRobot() {
            {
                return ResourceManager.GetString("ErrorGeomInRobot", resourceCulture);
            }
        }
        
        internal static string ErrorLoadFilesData() {
            {
                return ResourceManager.GetString("ErrorLoadFilesData", resourceCulture);
            }
        }
        
        internal static string ErrorReinforcementBeam() {
            {
                return ResourceManager.GetString("ErrorReinforcementBeam", resourceCulture);
            }
        }
        
        internal static string ErrorReinforcementColumn() {
            {
                return ResourceManager.GetString("ErrorReinforcementColumn", resourceCulture);
            }
        }
        
        internal static string ErrorReinforcementInfo() {
            {
                return ResourceManager.GetString("ErrorReinforcementInfo", resourceCulture);
            }
        }
        
        internal static string ErrorSectionInComplete() {
            {
                return ResourceManager.GetString("ErrorSectionInComplete", resourceCulture);
            }
        }
        
        internal static string ErrorSelect() {
            {
                return ResourceManager.GetString("ErrorSelect", resourceCulture);
            }
        }
        
        internal static string ErrorSelectType() {
            {
                return ResourceManager.GetString("ErrorSelectType", resourceCulture);
            }
        }
        
        internal static string ErrorShrikeGener() {
            {
                return ResourceManager.GetString("ErrorShrikeGener", resourceCulture);
            }
        }
        
        internal static string ErrorStirrupGener() {
            {
                return ResourceManager.GetString("ErrorStirrupGener", resourceCulture);
            }
        }
        
        internal static string ErrorSupportLack() {
            {
                return ResourceManager.GetString("ErrorSupportLack", resourceCulture);
            }
        }
        
        internal static string ErrorTypeReinfHook() {
            {
                return ResourceManager.GetString("ErrorTypeReinfHook", resourceCulture);
            }
        }
        
        internal static string ErrorTypeReinfShape() {
            {
                return ResourceManager.GetString("ErrorTypeReinfShape", resourceCulture);
            }
        }
        
        internal static string FormBeamLength() {
            {
                return ResourceManager.GetString("FormBeamLength", resourceCulture);
            }
        }
        
        internal static string FormTypeBarAddC() {
            {
                return ResourceManager.GetString("FormTypeBarAddC", resourceCulture);
            }
        }
        
        internal static string FormTypeBarAddEL() {
            {
                return ResourceManager.GetString("FormTypeBarAddEL", resourceCulture);
            }
        }
        
        internal static string FormTypeBarAddER() {
            {
                return ResourceManager.GetString("FormTypeBarAddER", resourceCulture);
            }
        }
        
        internal static string FormTypeBarAddL() {
            {
                return ResourceManager.GetString("FormTypeBarAddL", resourceCulture);
            }
        }
        
        internal static string FormTypeBarAddR() {
            {
                return ResourceManager.GetString("FormTypeBarAddR", resourceCulture);
            }
        }
        
        internal static string FormTypeMaterialNull() {
            {
                return ResourceManager.GetString("FormTypeMaterialNull", resourceCulture);
            }
        }
        
        internal static string ListType1() {
            {
                return ResourceManager.GetString("ListType1", resourceCulture);
            }
        }
        
        internal static string ListType10() {
            {
                return ResourceManager.GetString("ListType10", resourceCulture);
            }
        }
        
        internal static string ListType11() {
            {
                return ResourceManager.GetString("ListType11", resourceCulture);
            }
        }
        
        internal static string ListType12() {
            {
                return ResourceManager.GetString("ListType12", resourceCulture);
            }
        }
        
        internal static string ListType2() {
            {
                return ResourceManager.GetString("ListType2", resourceCulture);
            }
        }
        
        internal static string ListType3() {
            {
                return ResourceManager.GetString("ListType3", resourceCulture);
            }
        }
        
        internal static string ListType4() {
            {
                return ResourceManager.GetString("ListType4", resourceCulture);
            }
        }
        
        internal static string ListType5() {
            {
                return ResourceManager.GetString("ListType5", resourceCulture);
            }
        }
        
        internal static string ListType6() {
            {
                return ResourceManager.GetString("ListType6", resourceCulture);
            }
        }
        
        internal static string ListType7() {
            {
                return ResourceManager.GetString("ListType7", resourceCulture);
            }
        }
        
        internal static string ListType8() {
            {
                return ResourceManager.GetString("ListType8", resourceCulture);
            }
        }
        
        internal static string ListType9() {
            {
                return ResourceManager.GetString("ListType9", resourceCulture);
            }
        }
        
        internal static string MountAlphabetic() {
            {
                return ResourceManager.GetString("Mount_Alphabetic", resourceCulture);
            }
        }
        
        internal static string MountAngle() {
            {
                return ResourceManager.GetString("Mount_Angle", resourceCulture);
            }
        }
        
        internal static string MountCategorized() {
            {
                return ResourceManager.GetString("Mount_Categorized", resourceCulture);
            }
        }
        
        internal static string MountConstruction() {
            {
                return ResourceManager.GetString("Mount_Construction", resourceCulture);
            }
        }
        
        internal static string MountDimensions() {
            {
                return ResourceManager.GetString("Mount_Dimensions", resourceCulture);
            }
        }
        
        internal static string MountFace() {
            {
                return ResourceManager.GetString("Mount_Face", resourceCulture);
            }
        }
        
        internal static string MountFamily() {
            {
                return ResourceManager.GetString("Mount_Family", resourceCulture);
            }
        }
        
        internal static string MountInstanceDlg() {
            {
                return ResourceManager.GetString("Mount_InstanceDlg", resourceCulture);
            }
        }
        
        internal static string MountType() {
            {
                return ResourceManager.GetString("Mount_Type", resourceCulture);
            }
        }
        
        internal static string MountTypeDlg() {
            {
                return ResourceManager.GetString("Mount_TypeDlg", resourceCulture);
            }
        }
        
        internal static string MountX() {
            {
                return ResourceManager.GetString("Mount_X", resourceCulture);
            }
        }
        
        internal static string MountY() {
            {
                return ResourceManager.GetString("Mount_Y", resourceCulture);
            }
        }
        
        internal static string MsgGometryChanged() {
            {
                return ResourceManager.GetString("MSG_GometryChanged", resourceCulture);
            }
        }
        
        internal static string MsgGridDataRemove() {
            {
                return ResourceManager.GetString("MSG_GridData_Remove", resourceCulture);
            }
        }
        
        internal static string MsgRegionalSettingsChanged() {
            {
                return ResourceManager.GetString("MSG_RegionalSettingsChanged", resourceCulture);
            }
        }
        
        internal static string MsgRegionalSettingsChanged2() {
            {
                return ResourceManager.GetString("MSG_RegionalSettingsChanged2", resourceCulture);
            }
        }
        
        internal static string MsgRobotCouldNotReadRexFile() {
            {
                return ResourceManager.GetString("MSG_Robot_CouldNotReadREXFile", resourceCulture);
            }
        }
        
        internal static string MsgRobotCouldNotRetrieveParams() {
            {
                return ResourceManager.GetString("MSG_Robot_CouldNotRetrieveParams", resourceCulture);
            }
        }
        
        internal static string MsgRobotElemName() {
            {
                return ResourceManager.GetString("MSG_Robot_ElemName", resourceCulture);
            }
        }
        
        internal static string NameBeam() {
            {
                return ResourceManager.GetString("NameBeam", resourceCulture);
            }
        }
        
        internal static string NameHook() {
            {
                return ResourceManager.GetString("NameHook", resourceCulture);
            }
        }
        
        internal static string ProgressGrouping() {
            {
                return ResourceManager.GetString("ProgerssGruping", resourceCulture);
            }
        }
        
        internal static string ProgressDelete() {
            {
                return ResourceManager.GetString("ProgressDelete", resourceCulture);
            }
        }
        
        internal static string ProgressExportToRobot() {
            {
                return ResourceManager.GetString("ProgressExportToRobot", resourceCulture);
            }
        }
        
        internal static string ProgressGenerated() {
            {
                return ResourceManager.GetString("ProgressGenerated", resourceCulture);
            }
        }
        
        internal static string ProgressHeader() {
            {
                return ResourceManager.GetString("ProgressHeader", resourceCulture);
            }
        }
        
        internal static string ProgressImportFromRobot() {
            {
                return ResourceManager.GetString("ProgressImportFromRobot", resourceCulture);
            }
        }
        
        internal static string RebarDescAddBottomBars() {
            {
                return ResourceManager.GetString("RebarDescAddBottomBars", resourceCulture);
            }
        }
        
        internal static string RebarDescAddTopBars() {
            {
                return ResourceManager.GetString("RebarDescAddTopBars", resourceCulture);
            }
        }
        
        internal static string RebarDescAntiShrinkBars() {
            {
                return ResourceManager.GetString("RebarDescAntiShrinkBars", resourceCulture);
            }
        }
        
        internal static string RebarDescAntiShrinkStirrups() {
            {
                return ResourceManager.GetString("RebarDescAntiShrinkStirrups", resourceCulture);
            }
        }
        
        internal static string RebarDescArbitBar() {
            {
                return ResourceManager.GetString("RebarDescArbitBar", resourceCulture);
            }
        }
        
        internal static string RebarDescArbitStir() {
            {
                return ResourceManager.GetString("RebarDescArbitStir", resourceCulture);
            }
        }
        
        internal static string RebarDescMainBottomBars() {
            {
                return ResourceManager.GetString("RebarDescMainBottomBars", resourceCulture);
            }
        }
        
        internal static string RebarDescMainStirrups() {
            {
                return ResourceManager.GetString("RebarDescMainStirrups", resourceCulture);
            }
        }
        
        internal static string RebarDescMainTopBars() {
            {
                return ResourceManager.GetString("RebarDescMainTopBars", resourceCulture);
            }
        }
        
        internal static string RexCsvFilter() {
            {
                return ResourceManager.GetString("REX_CsvFilter", resourceCulture);
            }
        }
        
        internal static string RexModuleDescription() {
            {
                return ResourceManager.GetString("REX_ModuleDescription", resourceCulture);
            }
        }
        
        internal static string RexVersionInfo() {
            {
                return ResourceManager.GetString("REX_VersionInfo", resourceCulture);
            }
        }
        
        internal static string RobotVersionInfo() {
            {
                return ResourceManager.GetString("ROBOT_VersionInfo", resourceCulture);
            }
        }
        
        internal static string StandardBar() {
            {
                return ResourceManager.GetString("StandardBar", resourceCulture);
            }
        }
        
        internal static string StirrupTie() {
            {
                return ResourceManager.GetString("StirrupTie", resourceCulture);
            }
        }
    }
}
