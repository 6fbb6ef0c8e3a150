namespace REX.DReinfColumn.Resources.Images
{
    /// <summary>
    ///   Třída zdrojového plánu pro zpracování vyhledaných lokalizovaných řetězců atd.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Images
    {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Images()
        {
        }
        
        /// <summary>
        ///   Vrací v mezipaměti použitou instanci třídy ResourceManager pro tuto třídu.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManagerInstance
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DReinfColumn.Resources.Images.Images", typeof(Images).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Přepíše vlastnost CurrentUICulture aktuálního vlákna pro všechna
        ///   vyhledání prostředků pomocí této třídy záměru silného typu.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnCircleBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_column_circ", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnLShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_column_Lshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRectBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_column_rect", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnTShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_column_Tshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaC2ShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_C2shape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaC4ShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_C4shape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaCircShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_CircShape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaLShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_Lshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaNpShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_NPshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaRShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_Rshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaTShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_Tshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnRsaZShapeBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_columnRSA_Zshape", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GeomCircleBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_geomcirc", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GeomLBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_geomL", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GeomRectBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_geomrect", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap GeomTBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_geomT", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar1LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar1_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar1TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar1_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar1WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar1_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar2Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar2", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar2LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar2_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar2TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar2_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar2WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar2_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar3Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar3", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar3LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar3_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar3TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar3_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar3WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar3_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar4Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar4", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar4LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar4_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar4TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar4_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar4WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar4_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ShapeBar41Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_shapebar41", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone11Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone11", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone11LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone11_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone11TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone11_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone11WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone11_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone12Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone12", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone12LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone12_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone12TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone12_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone12WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone12_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone13Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone13", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone13LBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone13_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone13TBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone13_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone13WalecBitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone13_walec", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone21Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone21", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone22Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone22", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone23Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone23", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone31Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone31", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone32Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone32", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone33Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone33", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone41Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone41", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone42Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone42", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap StirrZone43Bitmap() {
            object obj = ResourceManagerInstance.GetObject("BMP_stirrzone43", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboBar1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Bar1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboBar2Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Bar2", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboBar3Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Bar3", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboBar4Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Bar4", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLBackLeftBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_back_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLBackRightBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_back_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLBottomBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_bottom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLFrontBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_front", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLLeftBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLRightLowerBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_right_lower", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLRightUpperBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_right_upper", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboLTopBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_L_top", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRBackBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_back", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRBottomBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_bottom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRFrontBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_front", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRLeftBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRRightBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboRTopBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_R_top", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionC2Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_C2", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionC4Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_C4", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionLBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_L", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionNpBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_NP", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionRectangularBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_Rectangular", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionRoundBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_Round", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionTBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_T", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboSectionZBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Section_Z", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirrL1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr_L1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirrT1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr_T1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirr1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirr2Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr2", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirr3Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr3", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirr4Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr4", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboStirr5Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Stirr5", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTBackBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_back", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTBottomBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_bottom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTFrontBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_front", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTFrontLeftBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_front_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTFrontRightBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_front_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTLeftLowerBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_left_lower", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTLeftUpperBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_left_upper", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTRightLowerBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_right_lower", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTRightUpperBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_right_upper", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboTTopBitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_T_top", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboZone1Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Zone1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboZone2Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Zone2", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ComboZone3Bitmap() {
            object obj = ResourceManagerInstance.GetObject("Combo_Zone3", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap FamilyInstanceBitmap() {
            object obj = ResourceManagerInstance.GetObject("family_instance", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListBarsBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_Bars", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListGeomBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_Geom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListMountPartBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_MountPart", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListStirrBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_Stirr", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListTheorReinfBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_TheorReinf", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ListUserReinforcementBitmap() {
            object obj = ResourceManagerInstance.GetObject("List_User_reinforcement", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ModifyTypeBitmap() {
            object obj = ResourceManagerInstance.GetObject("modify_type", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarCalculateBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_calculate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarCloseBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_close", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarHelpBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_help", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarInfoBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_info", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarOpenBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_open", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarPrintBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_print", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarSaveBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_save", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        /// <summary>
        ///   Vyhledá prostředek typu System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ToolbarSaveAsBitmap() {
            object obj = ResourceManagerInstance.GetObject("TOOLBAR_save_as", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
    }
}
