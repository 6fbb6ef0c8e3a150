using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace REX.DSteelConnB2C.Resources.Strings
{
	/// <summary>
	/// The module's texts, looked up by name in its string table (REX.DSteelConnB2C.Resources.Strings.Texts).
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
					resourceMan = new ResourceManager("REX.DSteelConnB2C.Resources.Strings.Texts", typeof(Texts).Assembly);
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

		internal static string AngleBoltsTitle()
		{
			return ResourceManager.GetString("AngleBoltsTitle", resourceCulture);
		}

		internal static string AngleWeldsDescription()
		{
			return ResourceManager.GetString("AngleWeldsDescription", resourceCulture);
		}

		internal static string AnglesTitle()
		{
			return ResourceManager.GetString("AnglesTitle", resourceCulture);
		}

		internal static string BracketBoltsTitle()
		{
			return ResourceManager.GetString("BracketBoltsTitle", resourceCulture);
		}

		internal static string BracketWeldsDescription()
		{
			return ResourceManager.GetString("BracketWeldsDescription", resourceCulture);
		}

		internal static string BracketsTitle()
		{
			return ResourceManager.GetString("BracketsTitle", resourceCulture);
		}

		internal static string ComponentCaption()
		{
			return ResourceManager.GetString("ComponentCaption", resourceCulture);
		}

		internal static string IBeamFormTitle()
		{
			return ResourceManager.GetString("IBeamFormTitle", resourceCulture);
		}

		internal static string ModuleDescription()
		{
			return ResourceManager.GetString("ModuleDescription", resourceCulture);
		}

		internal static string OtherBeamFormTitle()
		{
			return ResourceManager.GetString("OtherBeamFormTitle", resourceCulture);
		}

		internal static string PlateBoltsTitle()
		{
			return ResourceManager.GetString("PlateBoltsTitle", resourceCulture);
		}

		internal static string PlateTitle()
		{
			return ResourceManager.GetString("PlateTitle", resourceCulture);
		}

		internal static string PlateWeldsDescription()
		{
			return ResourceManager.GetString("PlateWeldsDescription", resourceCulture);
		}

		internal static string ProfilesTitle()
		{
			return ResourceManager.GetString("ProfilesTitle", resourceCulture);
		}

		internal static string RunQuestionCaption()
		{
			return ResourceManager.GetString("RunQuestionCaption", resourceCulture);
		}

		internal static string RunQuestionText()
		{
			return ResourceManager.GetString("RunQuestionText", resourceCulture);
		}

		internal static string SeatBoltsTitle()
		{
			return ResourceManager.GetString("SeatBoltsTitle", resourceCulture);
		}

		internal static string SeatWeldsDescription()
		{
			return ResourceManager.GetString("SeatWeldsDescription", resourceCulture);
		}

		internal static string SeatsTitle()
		{
			return ResourceManager.GetString("SeatsTitle", resourceCulture);
		}

		internal static string SectionCaption()
		{
			return ResourceManager.GetString("SectionCaption", resourceCulture);
		}

		internal static string SelectionTitle()
		{
			return ResourceManager.GetString("SelectionTitle", resourceCulture);
		}

		internal static string VersionInfo()
		{
			return ResourceManager.GetString("VersionInfo", resourceCulture);
		}

		internal static string WeldsCaption()
		{
			return ResourceManager.GetString("WeldsCaption", resourceCulture);
		}

		internal static string WeldsTitle()
		{
			return ResourceManager.GetString("WeldsTitle", resourceCulture);
		}
	}
}
