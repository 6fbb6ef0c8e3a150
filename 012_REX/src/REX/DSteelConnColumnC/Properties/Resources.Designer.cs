namespace REX.DSteelConnColumnC.Properties
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Globalization;
    using System.Resources;
    using System.Runtime.CompilerServices;

    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), DebuggerNonUserCode]
    internal class Resources
    {
        // Fields
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        // Methods
        internal Resources()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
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

        internal static Bitmap ToolbarCalculateBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_calculate", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ComboFootRectBitmap()
        {
            object @object = ResourceStore.GetObject("Combo_Foot_rect", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap FootRectBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Foot_Rect", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ComboFootSlopedBitmap()
        {
            object @object = ResourceStore.GetObject("Combo_Foot_sloped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ListPlateBitmap()
        {
            object @object = ResourceStore.GetObject("List_Plate", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarPrintBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_print", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarSaveAsBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_save_as", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarSaveBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_save", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ListFootBitmap()
        {
            object @object = ResourceStore.GetObject("List_Foot", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap FootSlopedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Foot_Sloped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ComboFootSteppedBitmap()
        {
            object @object = ResourceStore.GetObject("Combo_Foot_stepped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap FootSteppedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Foot_Stepped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ColumnFootSteppedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Column_foot_stepped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarOpenBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_open", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarInfoBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_info", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ListCodeParamsBitmap()
        {
            object @object = ResourceStore.GetObject("List_CodeParams", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap PlateFootRectBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Plate_foot_rect", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarCloseBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_close", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ColumnFootSlopedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Column_foot_sloped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ToolbarHelpBitmap()
        {
            object @object = ResourceStore.GetObject("TOOLBAR_help", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap PlateFootSteppedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Plate_foot_stepped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ListColumnBitmap()
        {
            object @object = ResourceStore.GetObject("List_Column", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap PlateFootSlopedBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Plate_foot_sloped", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ColumnBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Column", resourceCulture);
            return (Bitmap) @object;
        }

        internal static Bitmap ColumnFootRectBitmap()
        {
            object @object = ResourceStore.GetObject("BMP_Column_foot_rect", resourceCulture);
            return (Bitmap) @object;
        }

        // Properties
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceStore
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    ResourceManager manager = new ResourceManager("REX.DSteelConnColumnC.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = manager;
                }
                return resourceMan;
            }
        }
    }
}
