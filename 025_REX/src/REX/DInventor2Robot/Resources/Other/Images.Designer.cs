namespace REX.DInventor2Robot.Resources.Other {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    public class Images {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        internal Images() {
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DInventor2Robot.Resources.Other.Images", typeof(Images).Assembly);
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

        internal static System.Drawing.Bitmap ToolbarCalculateIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_calculate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarCloseIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_close", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarHelpIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_help", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarInfoIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_info", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarOpenIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_open", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarPrintIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_print", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarSaveIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_save", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }

        internal static System.Drawing.Bitmap ToolbarSaveAsIcon() {
            object obj = ResourceManager.GetObject("TOOLBAR_save_as", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
    }
}
