namespace REX.DInventor2Robot.Resources.Strings {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class Texts {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        internal Texts() {
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DInventor2Robot.Resources.Strings.Texts", typeof(Texts).Assembly);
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

        internal static string ErrorMessage() {
            return ResourceManager.GetString("ERR_Err", resourceCulture);
        }

        internal static string ErrorMessageInvariant() {
            return ResourceManager.GetString("ERR_ErrInv", resourceCulture);
        }

        internal static string ExportCanceled() {
            return ResourceManager.GetString("ERR_Export_Canceled", resourceCulture);
        }

        internal static string ExportCanceledInvariant() {
            return ResourceManager.GetString("ERR_Export_CanceledInv", resourceCulture);
        }

        internal static string IfaSaveError() {
            return ResourceManager.GetString("ERR_IFASave", resourceCulture);
        }

        internal static string IfaSaveErrorInvariant() {
            return ResourceManager.GetString("ERR_IFASaveInv", resourceCulture);
        }

        internal static string NotIfaFileError() {
            return ResourceManager.GetString("ERR_NotIFAFile", resourceCulture);
        }

        internal static string RsaNotRunError() {
            return ResourceManager.GetString("ERR_RSANotRun", resourceCulture);
        }

        internal static string InventorNotInstalledInfo() {
            return ResourceManager.GetString("INFO_InventorNotInstalled", resourceCulture);
        }

        internal static string InventorNotRunInfo() {
            return ResourceManager.GetString("INFO_InventorNotRun", resourceCulture);
        }

        internal static string ModelCorrectedInfo() {
            return ResourceManager.GetString("INFO_ModelCorrected", resourceCulture);
        }

        internal static string NoIfaInfo() {
            return ResourceManager.GetString("INFO_NoIFA", resourceCulture);
        }

        internal static string NoSimulationInfo() {
            return ResourceManager.GetString("INFO_NoSimulation", resourceCulture);
        }

        internal static string OkInfo() {
            return ResourceManager.GetString("INFO_OK", resourceCulture);
        }

        internal static string OkInfoInvariant() {
            return ResourceManager.GetString("INFO_OKInv", resourceCulture);
        }

        internal static string RsaNotInstalledInfo() {
            return ResourceManager.GetString("INFO_RSANotInstalled", resourceCulture);
        }

        internal static string RsaVersionInfo() {
            return ResourceManager.GetString("INFO_RSAVersion", resourceCulture);
        }

        internal static string StatBarInfo() {
            return ResourceManager.GetString("INFO_StatBar", resourceCulture);
        }

        internal static string StatBarInfoInvariant() {
            return ResourceManager.GetString("INFO_StatBarInv", resourceCulture);
        }

        internal static string StatSectInfo() {
            return ResourceManager.GetString("INFO_StatSect", resourceCulture);
        }

        internal static string StatSectInfoInvariant() {
            return ResourceManager.GetString("INFO_StatSectInv", resourceCulture);
        }

        internal static string ZAxisRotatedInfo() {
            return ResourceManager.GetString("INFO_ZAxeRotaded", resourceCulture);
        }

        internal static string ListData() {
            return ResourceManager.GetString("LIST_Data", resourceCulture);
        }

        internal static string ListResults() {
            return ResourceManager.GetString("LIST_Results", resourceCulture);
        }

        internal static string MessageBoxCaptionQuestion() {
            return ResourceManager.GetString("MessageBox_CaptionQuestion", resourceCulture);
        }

        internal static string MessageBoxErrorQuestion() {
            return ResourceManager.GetString("MessageBox_ErrorQuestion", resourceCulture);
        }

        internal static string ProgressIfaSave() {
            return ResourceManager.GetString("PROGRES_IFASave", resourceCulture);
        }

        internal static string ProgressIfaSaveInvariant() {
            return ResourceManager.GetString("PROGRES_IFASaveInv", resourceCulture);
        }

        internal static string ProgressMerge() {
            return ResourceManager.GetString("PROGRES_Merge", resourceCulture);
        }

        internal static string ProgressRsaDraw() {
            return ResourceManager.GetString("PROGRES_RSADraw", resourceCulture);
        }

        internal static string ProgressRsaLoad() {
            return ResourceManager.GetString("PROGRES_RSALoad", resourceCulture);
        }

        internal static string ProgressRsaOpen() {
            return ResourceManager.GetString("PROGRES_RSAOpen", resourceCulture);
        }

        internal static string ProgressSave() {
            return ResourceManager.GetString("PROGRES_Save", resourceCulture);
        }

        internal static string ProgressSectionsConversion() {
            return ResourceManager.GetString("PROGRES_SectionsConv", resourceCulture);
        }

        internal static string R2IfaOption1() {
            return ResourceManager.GetString("R2IFAOpt_1", resourceCulture);
        }

        internal static string R2IfaOption2() {
            return ResourceManager.GetString("R2IFAOpt_2", resourceCulture);
        }

        internal static string ModuleDescription() {
            return ResourceManager.GetString("REX_ModuleDescription", resourceCulture);
        }

        internal static string ModuleDescriptionInvariant() {
            return ResourceManager.GetString("REX_ModuleDescriptionInv", resourceCulture);
        }

        internal static string VersionInfo() {
            return ResourceManager.GetString("REX_VersionInfo", resourceCulture);
        }

        internal static string InventorIfaNotActivatedWarning() {
            return ResourceManager.GetString("WARN_InventorIFANotActivated", resourceCulture);
        }

        internal static string SectionNotFoundWarning() {
            return ResourceManager.GetString("WARN_SectNotFound", resourceCulture);
        }

        internal static string VersionDiffWarning() {
            return ResourceManager.GetString("WARN_VER_DIFF", resourceCulture);
        }

        internal static string VersionDiffWarning1() {
            return ResourceManager.GetString("WARN_VER_DIFF1", resourceCulture);
        }
    }
}
