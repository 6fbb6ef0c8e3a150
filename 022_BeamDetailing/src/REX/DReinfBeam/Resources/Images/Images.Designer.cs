namespace REX.DReinfBeam.Resources.Images {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Images {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Images() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DReinfBeam.Resources.Images.Images", typeof(Images).Assembly);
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
        
        internal static System.Drawing.Bitmap BarsAddGroup101() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_101", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup102() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_102", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup11() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_11", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup111() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_111", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup112() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_112", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup12() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_12", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup121() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_121", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup122() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_122", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup131() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_131", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup132() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_132", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup141() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_141", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup142() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_142", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup21() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_21", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup22() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_22", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup31() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_31", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BMP_BarsAdd_32() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup41() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_41", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BMP_BarsAdd_42() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_42", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup51() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_51", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup52() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_52", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup61() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_61", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup62() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_62", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup71() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_71", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup72() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_72", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup81() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_81", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup82() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_82", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAddGroup91() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_91", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BMP_BarsAdd_92() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd_92", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd101() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd101", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd102() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd102", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd11() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd11", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd111() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd111", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd112() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd112", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd12() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd12", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd121() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd121", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd122() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd122", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd131() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd131", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd132() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd132", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd141() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd141", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd142() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd142", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd21() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd21", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd22() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd22", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd31() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd31", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd32() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd41() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd41", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd42() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd42", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd51() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd51", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd52() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd52", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd61() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd61", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd62() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd62", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd71() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd71", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd72() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd72", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd81() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd81", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd82() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd82", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd91() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd91", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsAdd92() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsAdd92", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsMainGroup1() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsMain_1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsMainGroup2() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsMain_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsMain1() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsMain1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BarsMain2() {
            {
                object obj = ResourceManager.GetObject("BMP_BarsMain2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BeamSections() {
            {
                object obj = ResourceManager.GetObject("BMP_beam_sections", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BeamGeom() {
            {
                object obj = ResourceManager.GetObject("BMP_BeamGeom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BeamGeomRobot() {
            {
                object obj = ResourceManager.GetObject("BMP_BeamGeomRobot", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BeamGeomT() {
            {
                object obj = ResourceManager.GetObject("BMP_BeamGeomT", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SectionRect() {
            {
                object obj = ResourceManager.GetObject("BMP_Section_Rect", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SectionTShape() {
            {
                object obj = ResourceManager.GetObject("BMP_Section_TShape", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SpanStirr1() {
            {
                object obj = ResourceManager.GetObject("BMP_SpanStirr1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SpanStirr2() {
            {
                object obj = ResourceManager.GetObject("BMP_SpanStirr2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SpanStirr3() {
            {
                object obj = ResourceManager.GetObject("BMP_SpanStirr3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SpanStirr4() {
            {
                object obj = ResourceManager.GetObject("BMP_SpanStirr4", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd11() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd11", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd12() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd12", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd21() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd21", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd22() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd22", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd31() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd31", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd32() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd41() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd41", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrAdd42() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrAdd42", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrType1() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrType1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrType2() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrType2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrType3() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrType3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap StirrType4() {
            {
                object obj = ResourceManager.GetObject("BMP_StirrType4", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SupportStirr00() {
            {
                object obj = ResourceManager.GetObject("BMP_SupportStirr00", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SupportStirr01() {
            {
                object obj = ResourceManager.GetObject("BMP_SupportStirr01", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SupportStirr10() {
            {
                object obj = ResourceManager.GetObject("BMP_SupportStirr10", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SupportStirr11() {
            {
                object obj = ResourceManager.GetObject("BMP_SupportStirr11", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRBack() {
            {
                object obj = ResourceManager.GetObject("Combo_R_back", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRBottom() {
            {
                object obj = ResourceManager.GetObject("Combo_R_bottom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRFront() {
            {
                object obj = ResourceManager.GetObject("Combo_R_front", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRLeft() {
            {
                object obj = ResourceManager.GetObject("Combo_R_left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRRight() {
            {
                object obj = ResourceManager.GetObject("Combo_R_right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboRTop() {
            {
                object obj = ResourceManager.GetObject("Combo_R_top", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSectionRect() {
            {
                object obj = ResourceManager.GetObject("Combo_Section_Rect", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSectionTShape() {
            {
                object obj = ResourceManager.GetObject("Combo_Section_TShape", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboStirr1() {
            {
                object obj = ResourceManager.GetObject("Combo_Stirr1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboStirr2() {
            {
                object obj = ResourceManager.GetObject("Combo_Stirr2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboStirr3() {
            {
                object obj = ResourceManager.GetObject("Combo_Stirr3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboStirr4() {
            {
                object obj = ResourceManager.GetObject("Combo_Stirr4", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport00Left() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_00_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport00Right() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_00_Right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport01Left() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_01_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Combo_Support_01_Middle() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_01_Middle", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport01Right() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_01_Right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport02Left() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_02_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport02Middle() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_02_Middle", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport02Right() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_02_Right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport03Left() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_03_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport03Right() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_03_Right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport04Left() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_04_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboSupport04Right() {
            {
                object obj = ResourceManager.GetObject("Combo_Support_04_Right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboZone1() {
            {
                object obj = ResourceManager.GetObject("Combo_Zone1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboZone2() {
            {
                object obj = ResourceManager.GetObject("Combo_Zone2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboZone3() {
            {
                object obj = ResourceManager.GetObject("Combo_Zone3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ComboZone4() {
            {
                object obj = ResourceManager.GetObject("Combo_Zone4", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FamilyInstance() {
            {
                object obj = ResourceManager.GetObject("family_instance", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListBarAdd() {
            {
                object obj = ResourceManager.GetObject("List_BarAdd", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListBarMain() {
            {
                object obj = ResourceManager.GetObject("List_BarMain", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListGeom() {
            {
                object obj = ResourceManager.GetObject("List_Geom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListMountPart() {
            {
                object obj = ResourceManager.GetObject("List_MountPart", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListSections() {
            {
                object obj = ResourceManager.GetObject("List_Sections", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListStirr() {
            {
                object obj = ResourceManager.GetObject("List_Stirr", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap List_TheorReinf() {
            {
                object obj = ResourceManager.GetObject("List_TheorReinf", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListUserReinforcement() {
            {
                object obj = ResourceManager.GetObject("List_User_Reinforcement", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ListZone() {
            {
                object obj = ResourceManager.GetObject("List_Zone", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ModifyType() {
            {
                object obj = ResourceManager.GetObject("modify_type", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarCalculate() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_calculate", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarClose() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_close", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarHelp() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_help", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarInfo() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_info", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarOpen() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_open", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarPrint() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_print", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarSave() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_save", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ToolbarSaveAs() {
            {
                object obj = ResourceManager.GetObject("TOOLBAR_save_as", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
