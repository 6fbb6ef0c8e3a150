using System;
using System.Globalization;
using System.Reflection;

namespace Versioning
{
	internal static class VersionFormatter
	{
		public static string GetCurrentVersionText()
		{
			return GetAssemblyVersionText(bAddRevision: false);
		}

		public static string GetAssemblyVersionText(bool bAddRevision)
		{
			Version version = Assembly.GetExecutingAssembly().GetName().Version;
			return FormatVersion(version, bAddRevision);
		}

		public static string GetVersionText(Version Item)
		{
			return FormatVersion(Item, bAddRevision: false);
		}

		public static string FormatVersion(Version Item, bool bAddRevision)
		{
			string text = checked(Item.Major.ToString() + "." + Item.Minor.ToString());
			if (Item.Build != 0)
			{
				text = checked(text + "." + Item.Build);
			}
			if (bAddRevision && Item.Revision != 0)
			{
				text = checked(text + "." + Item.Revision);
			}
			return text;
		}

		/// <summary>
		/// Parsing uses en-US so '.' is the decimal point under any culture; minor 10 and minor 1
		/// both give 2.1.
		/// </summary>
		public static double GetVersionAsDouble(Version Item)
		{
			return ParseVersionDouble(Item.Major.ToString() + "." + Item.Minor.ToString());
		}

		public static double ParseVersionDouble(string text)
		{
			return Convert.ToDouble(text, new CultureInfo("en-US", false).NumberFormat);
		}
	}
}
