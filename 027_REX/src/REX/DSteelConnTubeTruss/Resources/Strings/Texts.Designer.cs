namespace REX.DSteelConnTubeTruss.Resources.Strings
{
    using System.Reflection;
    using System.Resources;
    using System.Globalization;

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Texts
    {
        //--- Private fields ---
        private static ResourceManager resourceman;
        private static CultureInfo resourceCulture;

        internal Texts()
        {
        }

        static Texts()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceman, null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("REX.DSteelConnTubeTruss.Resources.Strings.Texts", typeof(Texts).Assembly);
                    resourceman = temp;
                }
                return resourceman;
            }
        }
        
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

        internal static string GetDemoVersionInfo()
        {
            return ResourceManager.GetString("DemoVersionInfo", resourceCulture);
        }

        internal static string GetEmpty()
        {
            return ResourceManager.GetString("Empty", resourceCulture);
        }

        internal static string GetErrorSectionIncomplete()
        {
            return ResourceManager.GetString("Error_SectionIncomplete", resourceCulture);
        }

        internal static string GetErrorCheckGeom()
        {
            return ResourceManager.GetString("ErrorCheckGeom", resourceCulture);
        }

        internal static string GetErrorSelect()
        {
            return ResourceManager.GetString("ErrorSelect", resourceCulture);
        }

        internal static string GetErrorSelectType()
        {
            return ResourceManager.GetString("ErrorSelectType", resourceCulture);
        }

        internal static string GetLayoutBrackets()
        {
            return ResourceManager.GetString("Layout_Brackets", resourceCulture);
        }

        internal static string GetLayoutDiagonals()
        {
            return ResourceManager.GetString("Layout_Diagonals", resourceCulture);
        }

        internal static string GetLayoutGeometry()
        {
            return ResourceManager.GetString("Layout_Geometry", resourceCulture);
        }

        internal static string GetListData()
        {
            return ResourceManager.GetString("LIST_Data", resourceCulture);
        }

        internal static string GetListResults()
        {
            return ResourceManager.GetString("LIST_Results", resourceCulture);
        }

        internal static string GetMessageBoxCaptionQuestion()
        {
            return ResourceManager.GetString("MessageBox_CaptionQuestion", resourceCulture);
        }

        internal static string GetMessageBoxErrorQuestion()
        {
            return ResourceManager.GetString("MessageBox_ErrorQuestion", resourceCulture);
        }

        internal static string GetRevitFamily()
        {
            return ResourceManager.GetString("REVIT_Family", resourceCulture);
        }

        internal static string GetRevitType()
        {
            return ResourceManager.GetString("REVIT_Type", resourceCulture);
        }

        internal static string GetRexModuleDescription()
        {
            return ResourceManager.GetString("REX_ModuleDescription", resourceCulture);
        }

        internal static string GetRexVersionInfo()
        {
            return ResourceManager.GetString("REX_VersionInfo", resourceCulture);
        }

        internal static string GetRobotDiagonalLeft()
        {
            return ResourceManager.GetString("ROBOT_DiagonalLeft", resourceCulture);
        }

        internal static string GetRobotDiagonalLower()
        {
            return ResourceManager.GetString("ROBOT_DiagonalLower", resourceCulture);
        }

        internal static string GetRobotDiagonalRight()
        {
            return ResourceManager.GetString("ROBOT_DiagonalRight", resourceCulture);
        }

        internal static string GetRobotDiagonalUpper()
        {
            return ResourceManager.GetString("ROBOT_DiagonalUpper", resourceCulture);
        }

        internal static string GetRobotTube()
        {
            return ResourceManager.GetString("ROBOT_Tube", resourceCulture);
        }
    }
}
