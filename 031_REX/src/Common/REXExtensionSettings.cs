/*
 * Reads settings.xml files for an extension into flags and a list of per-context entries, and
 * decides for each context whether it is supported on this process architecture and operating
 * system. LoadSettings walks the settings, shared and private module folders in turn. Each XML
 * file is descended ROXML → settings → control, and every other element at those levels goes to
 * the overridable OnParse. Contexts from all files collect in one list that FindContext searches
 * by name.
 */
using System;

using System.Collections.Generic;
using System.IO;
using System.Xml;

using Autodesk.REX.Common;

namespace REX.Common
{
	public class REXExtensionSettingsContext
	{
		/// <summary>
		/// Only the member names matter here: CheckOption searches Options for the lowercased name
		/// as a substring.
		/// </summary>
		public enum OptionList
		{
			None = 0x00000001,
			Subscription = 0x00000002
		}
		/// <summary>
		/// Records which optional attributes the context element actually had, so callers can tell
		/// a value that was read from a default.
		/// </summary>
		public class REXReadStatus
		{
			public bool ControlMode = false;
			public bool Parameters = false;
		}
		public string Name;
		public string SubName;
		public string MinVersion;
		public string Options = "";
		public bool Supported = false;
		public string Languages = "";
		public REXExtensionSettingsContext.REXReadStatus ReadStatus = new REXReadStatus();
		public string Architecture = "";
		public string OperatingSystem = "";

		/// <summary>
		/// Keeps the enum's default unless the context element has a form attribute;
		/// ReadStatus.ControlMode tells which case applies.
		/// </summary>
		public REXControlMode ControlMode;
		public bool Parameters = false;

		/// <summary>
		/// Case-insensitive substring test, e.g. Options "Subscription;Other" matches
		/// OptionList.Subscription; a null or empty list matches nothing.
		/// </summary>
		public bool CheckOption(OptionList Option)
		{
			if (Options == null || Options == "")
				return false;
			if (Options.ToLower().IndexOf(Option.ToString().ToLower()) >= 0)
				return true;
			return false;
		}

		/// <summary>
		/// Uses the same substring rule as CheckOption, so "en" matches any list that contains
		/// those letters anywhere.
		/// </summary>
		public bool CheckLanguage(string Language)
		{
			if (Languages == null || Languages == "")
				return false;
			if (Languages.ToLower().IndexOf(Language.ToString().ToLower()) >= 0)
				return true;
			return false;
		}
	}

	public class REXExtensionSettingsLanguages
	{
		public bool Valid = false;
		public bool Supported = true;
	}

	public class REXExtensionSettingsUserInterface
	{
		public bool Valid = false;
		public bool Supported = true;
	}

	public class REXExtensionBaseSettings
	{
		private REXEnvironment EnvRef = null;
		private REXContext CtxRef = null;
		public REXExtensionSettingsLanguages Languages = new REXExtensionSettingsLanguages();
		public REXExtensionSettingsUserInterface UserInterface = new REXExtensionSettingsUserInterface();

		private List<REXExtensionSettingsContext> Contexts = new List<REXExtensionSettingsContext>();

		/// <summary>
		/// The environment is built from the product's version name and resolves the module folders
		/// that LoadContextSettings reads.
		/// </summary>
		public REXExtensionBaseSettings(REXContext Ctx)
		{
			CtxRef = Ctx;
			EnvRef = new REXEnvironment(Ctx.Product.VersionName);
		}

		public virtual bool LoadSettings()
		{
			return LoadContextSettings(CtxRef.Extension.Name);
		}

		/// <summary>
		/// Loads the folders in the order settings, shared, private. &amp;&amp; stops at the first
		/// failure, so later folders are skipped while contexts already read stay in the list.
		/// </summary>
		public virtual bool LoadContextSettings(string CtxName)
		{
			return
				LoadSettings(EnvRef.GetModulePath(REXEnvironment.PathType.PATH_SETTINGS, CtxName)) &&
				LoadSettings(EnvRef.GetModulePath(REXEnvironment.PathType.PATH_SHARED, CtxName)) &&
				LoadSettings(EnvRef.GetModulePath(REXEnvironment.PathType.PATH_PRIVATE, CtxName));
		}

		/// <summary>
		/// An empty path is logged and fails. A folder without settings.xml succeeds with nothing
		/// read. Any exception from reading or parsing, not only an XML error, is logged and turns
		/// into false.
		/// </summary>
		public bool LoadSettings(string Folder)
		{
			try
			{
				string name = Folder;
				if (name == "")
				{
					REXLogger.Log("Bad environment!\n" + Environment.StackTrace);
					return false;
				}

				string TheFile = name + "\\settings.xml";
				if (!System.IO.File.Exists((string)TheFile))
				{
					return true;
				}

				return LoadSettingsXML(name + "\\settings.xml");
			}
			catch (Exception e)
			{
				REXLogger.Log("Load settings xml data exception!", e);
				return false;
			}
		}

		/// <summary>
		/// Case-insensitive; returns the first match in load order, so an entry from an earlier
		/// file wins over a later duplicate.
		/// </summary>
		public REXExtensionSettingsContext FindContext(string Name)
		{
			foreach (REXExtensionSettingsContext context in Contexts)
			{
				if (context.Name.ToLower() == Name.ToLower())
				{
					return context;
				}
			}
			return null;
		}

		public REXExtensionSettingsContext FindContext(string Name, string SubName)
		{
			foreach (REXExtensionSettingsContext context in Contexts)
			{
				if (context.Name.ToLower() == Name.ToLower() &&
					context.SubName.ToLower() == SubName.ToLower())
				{
					return context;
				}
			}
			return null;
		}

		public REXEnvironment GetREXEnvironment
		{
			get { return EnvRef; }
		}

		/// <summary>
		/// Hook for subclasses: it receives every element that the built-in parser does not handle.
		/// Its false results are collected, but parsing goes on.
		/// </summary>
		public virtual bool OnParse(XmlNode Node)
		{
			return true;
		}

		/// <summary>
		/// Nodes are visited in document order. A failing ROXML block ends the load at once, while
		/// an OnParse failure only clears the result.
		/// </summary>
		protected bool LoadSettingsXML(string FullPath)
		{
			bool result = true;

			try
			{
				XmlDocument docRef = new XmlDocument();
				// With no resolver, external DTDs or entities that the file references are not
				// fetched.
				docRef.XmlResolver = null;
				docRef.Load(FullPath);

				if (docRef.HasChildNodes)
				{
					for (int i = 0; i < docRef.ChildNodes.Count; i++)
					{
						if (docRef.ChildNodes[i].Name == "ROXML")
						{
							if (!ParseSettingsXMLROXML(docRef.ChildNodes[i]))
							{
								return false;
							}
						}
						else
						{
							result &= OnParse(docRef.ChildNodes[i]);
						}
					}
				}
			}
			catch (XmlException e)
			{
				REXLogger.Set("Engine");
				REXLogger.Log("Parse settings xml data exception!", e);
				return false;
			}

			return result;
		}

		/// <summary>
		/// Same pattern one level down: settings children are parsed, and everything else goes to
		/// OnParse.
		/// </summary>
		private bool ParseSettingsXMLROXML(XmlNode Node)
		{
			bool result = true;
			if (Node.HasChildNodes)
			{
				for (int i = 0; i < Node.ChildNodes.Count; i++)
				{
					if (Node.ChildNodes[i].Name == "settings")
					{
						if (!ParseSettingsXMLSettings(Node.ChildNodes[i]))
						{
							return false;
						}
					}
					else
					{
						result &= OnParse(Node.ChildNodes[i]);
					}
				}
			}
			return result;
		}

		private bool ParseSettingsXMLSettings(XmlNode Node)
		{
			bool result = true;
			if (Node.HasChildNodes)
			{
				for (int i = 0; i < Node.ChildNodes.Count; i++)
				{
					if (Node.ChildNodes[i].Name == "control")
					{
						if (!ParseSettingsControl(Node.ChildNodes[i]))
						{
							return false;
						}
					}
					else
					{
						result &= OnParse(Node.ChildNodes[i]);
					}
				}
			}
			return result;
		}

		//configuration="type1 comparer version architecture;type2 comparer version architecture"
		//os.disable="<  6.0;>  7.0 x86"
		public bool CheckOperatingSystem(string osDisable)
		{
			// Returns false (disabled) when any semicolon-separated rule matches the running OS
			// version and, if the rule names one, the process architecture. E.g. "<  6.0;>  7.0
			// x86" disables versions below 6.0 on any architecture and versions above 7.0 only in
			// an x86 process; on 6.1 neither rule matches and the result is true.
			string[] osSupport;
			if (!string.IsNullOrEmpty(osDisable))
			{
				osSupport = osDisable.Split(new char[] { ';' });
				foreach (string osDis in osSupport)
				{
					if (!string.IsNullOrEmpty(osDis))
					{
						string[] items = osDis.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
						Version ver = Environment.OSVersion.Version;
						string arch = "";
						string compare = "=";

						if (items.Length > 0)
						{
							compare = items[0];
						}
						else
						{
							continue;
						}

						if (items.Length > 1)
						{
							// A malformed version makes Version throw. The exception leaves this
							// method and, when reached through LoadSettings, is logged there as a
							// failed load.
							ver = new Version(items[1]);
						}
						else
						{
							// A rule with only a comparer ends the loop, so later rules are
							// ignored and the result is true unless an earlier rule matched.
							break;
						}

						if (items.Length > 2)
						{
							arch = items[2];
						}

						// An unknown comparer leaves disabled false, so that rule never matches.
						bool disabled = false;
						if (compare == "=" && Environment.OSVersion.Version == ver) disabled = true;
						if (compare == "<" && Environment.OSVersion.Version < ver) disabled = true;
						if (compare == ">" && Environment.OSVersion.Version > ver) disabled = true;
						if (compare == "<=" && Environment.OSVersion.Version <= ver) disabled = true;
						if (compare == ">=" && Environment.OSVersion.Version >= ver) disabled = true;

						if (disabled)
						{
							if (!string.IsNullOrEmpty(arch))
							{
								if (REXLibrary.GetProcessArchitecture() == arch)
								{
									return false;
								}
								else
								{
									// The architecture differs, so this rule does not apply and
									// the next one is checked.
									continue;
								}
							}
							else
							{
								return false;
							}
						}
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Handles languages, userinterface and context children. Other names are ignored here and
		/// not passed to OnParse, and the method returns true whatever it reads.
		/// </summary>
		private bool ParseSettingsControl(XmlNode Node)
		{
			if (Node.HasChildNodes)
			{
				for (int i = 0; i < Node.ChildNodes.Count; i++)
				{
					if (Node.ChildNodes[i].Name == "languages")
					{
						Languages.Supported = REXXMLHelper.GetAttributeAsBool(Node.ChildNodes[i], "supported");
						Languages.Valid = true;
					}
					if (Node.ChildNodes[i].Name == "userinterface")
					{
						UserInterface.Supported = REXXMLHelper.GetAttributeAsBool(Node.ChildNodes[i], "supported");
						UserInterface.Valid = true;
					}
					if (Node.ChildNodes[i].Name == "context")
					{
						REXExtensionSettingsContext Context = new REXExtensionSettingsContext();
						Context.Name = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "name");
						Context.SubName = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "subname");
						Context.MinVersion = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "version");
						Context.Options = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "optionlist");
						Context.Supported = REXXMLHelper.GetAttributeAsBool(Node.ChildNodes[i], "supported");
						Context.Languages = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "languages");
						Context.Architecture = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "architecture");
						Context.OperatingSystem = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "os.disable");
						// A missing parameters attribute means true; ReadStatus.Parameters is set
						// only when the value was read.
						if (!REXXMLHelper.IsAttribute(Node.ChildNodes[i], "parameters"))
						{
							Context.Parameters = true;
						}
						else
						{
							Context.ReadStatus.Parameters = true;
							Context.Parameters = REXXMLHelper.GetAttributeAsBool(Node.ChildNodes[i], "parameters");
						}
						// An empty architecture accepts any process. Otherwise a mismatch marks
						// the context unsupported, and the OS rules are then not checked.
						if (Context.Architecture != "")
						{
							if (REXLibrary.GetProcessArchitecture() != Context.Architecture)
							{
								Context.Supported = false;
							}
						}
						if (Context.Supported)
						{
							Context.Supported = CheckOperatingSystem(Context.OperatingSystem);
						}

						if (REXXMLHelper.IsAttribute(Node.ChildNodes[i], "form"))
						{
							Context.ReadStatus.ControlMode = true;
							string TheMode = REXXMLHelper.GetAttributeAsString(Node.ChildNodes[i], "form");

							// Any form value other than non-modal or control, including an empty
							// one, gives MODAL.
							Context.ControlMode = REXControlMode.MODAL;
							if (TheMode == "non-modal")
							{
								Context.ControlMode = REXControlMode.NONE;
							}
							if (TheMode == "control")
							{
								Context.ControlMode = REXControlMode.CONTROL;
							}
						}
						// Added even when unsupported or a duplicate, so callers must check
						// Supported.
						Contexts.Add(Context);
					}
				}
			}

			return true;
		}
	}
}
