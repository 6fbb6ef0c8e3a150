using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace REX.DSteelConnColumnC.Resources.Strings
{
	[DebuggerNonUserCode]
	[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
	public class Texts
	{
		private static ResourceManager resourceMan;

		private static CultureInfo resourceCulture;

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static ResourceManager ResourceManager
		{
			get
			{
				if (object.ReferenceEquals(resourceMan, null))
				{
					ResourceManager manager = new ResourceManager("REX.DSteelConnColumnC.Resources.Strings.Texts", typeof(Texts).Assembly);
					resourceMan = manager;
				}
				return resourceMan;
			}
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

		internal static string AddStiffColTypeDouble()
		{
			return ResourceManager.GetString("AddStiffColTypeDouble", resourceCulture);
		}

		internal static string AddStiffColTypeLeft()
		{
			return ResourceManager.GetString("AddStiffColTypeLeft", resourceCulture);
		}

		internal static string AddStiffColTypeNone()
		{
			return ResourceManager.GetString("AddStiffColTypeNone", resourceCulture);
		}

		internal static string AddStiffColTypePlate()
		{
			return ResourceManager.GetString("AddStiffColTypePlate", resourceCulture);
		}

		internal static string AddStiffColTypeRight()
		{
			return ResourceManager.GetString("AddStiffColTypeRight", resourceCulture);
		}

		internal static string BarNumber()
		{
			return ResourceManager.GetString("BarNumber", resourceCulture);
		}

		internal static string DemoVersionInfo()
		{
			return ResourceManager.GetString("DemoVersionInfo", resourceCulture);
		}

		internal static string Empty()
		{
			return ResourceManager.GetString("Empty", resourceCulture);
		}

		internal static string Error_BeamMaterial()
		{
			return ResourceManager.GetString("Error_BeamMaterial", resourceCulture);
		}

		internal static string Error_BeamNotSelected()
		{
			return ResourceManager.GetString("Error_BeamNotSelected", resourceCulture);
		}

		internal static string Error_ColumnMaterial()
		{
			return ResourceManager.GetString("Error_ColumnMaterial", resourceCulture);
		}

		internal static string Error_ColumnNotSelected()
		{
			return ResourceManager.GetString("Error_ColumnNotSelected", resourceCulture);
		}

		internal static string Error_ElementGeometry()
		{
			return ResourceManager.GetString("Error_ElementGeometry", resourceCulture);
		}

		internal static string Error_SectionIncomplete()
		{
			return ResourceManager.GetString("Error_SectionIncomplete", resourceCulture);
		}

		internal static string ErrorCheckGeom()
		{
			return ResourceManager.GetString("ErrorCheckGeom", resourceCulture);
		}

		internal static string ErrorSelect()
		{
			return ResourceManager.GetString("ErrorSelect", resourceCulture);
		}

		internal static string ErrorSelectType()
		{
			return ResourceManager.GetString("ErrorSelectType", resourceCulture);
		}

		internal static string Layout_Bolts()
		{
			return ResourceManager.GetString("Layout_Bolts", resourceCulture);
		}

		internal static string Layout_Brackets()
		{
			return ResourceManager.GetString("Layout_Brackets", resourceCulture);
		}

		internal static string Layout_Column()
		{
			return ResourceManager.GetString("Layout_Column", resourceCulture);
		}

		internal static string Layout_EndPlate()
		{
			return ResourceManager.GetString("Layout_EndPlate", resourceCulture);
		}

		internal static string Layout_Foot()
		{
			return ResourceManager.GetString("Layout_Foot", resourceCulture);
		}

		internal static string Layout_Geometry()
		{
			return ResourceManager.GetString("Layout_Geometry", resourceCulture);
		}

		internal static string Layout_Stiffeners()
		{
			return ResourceManager.GetString("Layout_Stiffeners", resourceCulture);
		}

		internal static string Layout_Welds()
		{
			return ResourceManager.GetString("Layout_Welds", resourceCulture);
		}

		internal static string LIST_Data()
		{
			return ResourceManager.GetString("LIST_Data", resourceCulture);
		}

		internal static string LIST_Results()
		{
			return ResourceManager.GetString("LIST_Results", resourceCulture);
		}

		internal static string Material()
		{
			return ResourceManager.GetString("Material", resourceCulture);
		}

		internal static string MessageBox_CaptionQuestion()
		{
			return ResourceManager.GetString("MessageBox_CaptionQuestion", resourceCulture);
		}

		internal static string MessageBox_ErrorQuestion()
		{
			return ResourceManager.GetString("MessageBox_ErrorQuestion", resourceCulture);
		}

		internal static string REVIT_Family()
		{
			return ResourceManager.GetString("REVIT_Family", resourceCulture);
		}

		internal static string REVIT_Type()
		{
			return ResourceManager.GetString("REVIT_Type", resourceCulture);
		}

		internal static string REX_ModuleDescription()
		{
			return ResourceManager.GetString("REX_ModuleDescription", resourceCulture);
		}

		internal static string REX_VersionInfo()
		{
			return ResourceManager.GetString("REX_VersionInfo", resourceCulture);
		}

		internal static string ROBOT_ColumnC()
		{
			return ResourceManager.GetString("ROBOT_ColumnC", resourceCulture);
		}

		internal static string Section()
		{
			return ResourceManager.GetString("Section", resourceCulture);
		}

		internal Texts()
		{
		}
	}
}
