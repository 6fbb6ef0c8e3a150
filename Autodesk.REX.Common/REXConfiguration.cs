// Configuration and XML helpers of the REX engine (Autodesk.REX.Common).
using System;
using System.IO;
using System.Reflection;
using System.Xml;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// The installation's configuration, read from REXConfiguration.xml beside the calling assembly
	/// (or the engine). A missing file or value leaves the value empty; callers have defaults.
	/// </summary>
	public static class REXConfiguration
	{
		public class REXConfigurationHost
		{
			public string ProgId = "";
			public string ACADPlatform = "";
			public string Connection = "";
			public string Versions = "";
		}

		public class REXConfigurationControl
		{
			public string VersionName = "";
			public string CompatibileVersionName = "";
			public REXConfigurationHost SOLRADEX = new REXConfigurationHost();
			public REXConfigurationHost Civil3D = new REXConfigurationHost();
		}

		public static REXConfigurationControl Control = new REXConfigurationControl();

		public const string FileName = "REXConfiguration.xml";

		/// <summary>
		/// Reads the configuration file that lies beside the assembly.
		/// </summary>
		public static void Initialize(Assembly Caller)
		{
			REXConfigurationControl control = new REXConfigurationControl();
			try
			{
				string folder = Caller != null && !string.IsNullOrEmpty(Caller.Location) ? Path.GetDirectoryName(Caller.Location) : REXEnvironment.Root;
				string file = Path.Combine(folder, FileName);
				if (File.Exists(file))
				{
					XmlDocument document = new XmlDocument();
					document.Load(file);
					XmlNode root = document.DocumentElement;
					control.VersionName = Value(root, "VersionName");
					control.CompatibileVersionName = Value(root, "CompatibleVersionName");
					ReadHost(root.SelectSingleNode("SOLRADEX"), control.SOLRADEX);
					ReadHost(root.SelectSingleNode("Civil3D"), control.Civil3D);
				}
			}
			catch (Exception)
			{
			}
			Control = control;
		}

		private static void ReadHost(XmlNode Node, REXConfigurationHost Host)
		{
			if (Node == null)
				return;
			Host.ProgId = Value(Node, "ProgId");
			Host.ACADPlatform = Value(Node, "ACADPlatform");
			Host.Connection = Value(Node, "Connection");
			Host.Versions = Value(Node, "Versions");
		}

		private static string Value(XmlNode Node, string Name)
		{
			XmlNode child = Node == null ? null : Node.SelectSingleNode(Name);
			return child == null ? "" : child.InnerText.Trim();
		}
	}

	/// <summary>
	/// Reading of attributes of settings files.
	/// </summary>
	public class REXXMLHelper
	{
		public static bool IsAttribute(XmlNode Node, string Name)
		{
			return Node != null && Node.Attributes != null && Node.Attributes[Name] != null;
		}

		public static string GetAttributeAsString(XmlNode Node, string Name)
		{
			if (!IsAttribute(Node, Name))
				return "";
			return Node.Attributes[Name].Value;
		}

		/// <summary>
		/// "true", "yes" and "1" (any case) are true; everything else, or no attribute, is false.
		/// </summary>
		public static bool GetAttributeAsBool(XmlNode Node, string Name)
		{
			string value = GetAttributeAsString(Node, Name).Trim().ToLowerInvariant();
			return value == "true" || value == "yes" || value == "1";
		}
	}
}
