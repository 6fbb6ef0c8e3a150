using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace REX.DSteelConnB2G.Resources.Strings
{
	/// <summary>
	/// The module's texts, looked up by name in its string table (REX.DSteelConnB2G.Resources.Strings.Texts).
	/// </summary>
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
					resourceMan = new ResourceManager("REX.DSteelConnB2G.Resources.Strings.Texts", typeof(Texts).Assembly);
				}
				return resourceMan;
			}
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static CultureInfo Culture
		{
			get { return resourceCulture; }
			set { resourceCulture = value; }
		}

		internal static string AngleBoltsLayout()
		{
			return ResourceManager.GetString("AngleBoltsLayout", resourceCulture);
		}

		internal static string AngleWeldsDescription()
		{
			return ResourceManager.GetString("AngleWeldsDescription", resourceCulture);
		}

		internal static string AnglesLayout()
		{
			return ResourceManager.GetString("AnglesLayout", resourceCulture);
		}

		internal static string DefaultCaption()
		{
			return ResourceManager.GetString("DefaultCaption", resourceCulture);
		}

		internal static string GirderFlangeTitle()
		{
			return ResourceManager.GetString("GirderFlangeTitle", resourceCulture);
		}

		internal static string GirderWebTitle()
		{
			return ResourceManager.GetString("GirderWebTitle", resourceCulture);
		}

		internal static string LeftBeamCaption()
		{
			return ResourceManager.GetString("LeftBeamCaption", resourceCulture);
		}

		internal static string ModuleDescription()
		{
			return ResourceManager.GetString("ModuleDescription", resourceCulture);
		}

		internal static string PlateBoltsLayout()
		{
			return ResourceManager.GetString("PlateBoltsLayout", resourceCulture);
		}

		internal static string PlateLayout()
		{
			return ResourceManager.GetString("PlateLayout", resourceCulture);
		}

		internal static string PlateWeldsDescription()
		{
			return ResourceManager.GetString("PlateWeldsDescription", resourceCulture);
		}

		internal static string ProfilesLayout()
		{
			return ResourceManager.GetString("ProfilesLayout", resourceCulture);
		}

		internal static string RightBeamCaption()
		{
			return ResourceManager.GetString("RightBeamCaption", resourceCulture);
		}

		internal static string RunQuestionCaption()
		{
			return ResourceManager.GetString("RunQuestionCaption", resourceCulture);
		}

		internal static string RunQuestionText()
		{
			return ResourceManager.GetString("RunQuestionText", resourceCulture);
		}

		internal static string SeatBoltsLayout()
		{
			return ResourceManager.GetString("SeatBoltsLayout", resourceCulture);
		}

		internal static string SeatWeldsLayout()
		{
			return ResourceManager.GetString("SeatWeldsLayout", resourceCulture);
		}

		internal static string SeatsLayout()
		{
			return ResourceManager.GetString("SeatsLayout", resourceCulture);
		}

		internal static string SelectionLayout()
		{
			return ResourceManager.GetString("SelectionLayout", resourceCulture);
		}

		internal static string StiffenerBoltsLayout()
		{
			return ResourceManager.GetString("StiffenerBoltsLayout", resourceCulture);
		}

		internal static string StiffenerWeldsDescription()
		{
			return ResourceManager.GetString("StiffenerWeldsDescription", resourceCulture);
		}

		internal static string StiffenersLayout()
		{
			return ResourceManager.GetString("StiffenersLayout", resourceCulture);
		}

		internal static string VersionInfo()
		{
			return ResourceManager.GetString("VersionInfo", resourceCulture);
		}

		internal static string WeldsLayout()
		{
			return ResourceManager.GetString("WeldsLayout", resourceCulture);
		}
	}
}
