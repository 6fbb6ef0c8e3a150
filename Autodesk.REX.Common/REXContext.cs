// The run context of the REX engine (Autodesk.REX.Common): what a module's start hands to the engine
// and to the application (control mode, host product, extension name and result, loaded engine).
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// Flags that say which Control values were set explicitly by the caller.
	/// </summary>
	public class REXContextControlFlags
	{
		public bool UserInterface;
	}

	/// <summary>
	/// How the extension runs: mode, window hosting, user interface, language and units.
	/// </summary>
	public class REXContextControl
	{
		private bool userInterface = true;

		public REXMode Mode = REXMode.Single;
		public REXControlMode ControlMode = REXControlMode.Object;
		public IWin32Window Parent;
		public int Language = 1033;
		public string CultureInfoName = "en-US";
		public REXUnitsSystemType UnitsSystem = REXUnitsSystemType.Metric;
		public string EngineVersion = "";
		public bool InteractiveCommand;
		public REXContextControlFlags Flags = new REXContextControlFlags();
		public Dictionary<string, object> References = new Dictionary<string, object>();

		/// <summary>
		/// Setting it marks the value as explicit (Flags.UserInterface), so that the settings file
		/// and the run context do not override it.
		/// </summary>
		public bool UserInterface
		{
			get { return userInterface; }
			set { userInterface = value; Flags.UserInterface = true; }
		}
	}

	/// <summary>
	/// The host product: its type, version, named data (strings) and objects (host API objects).
	/// </summary>
	public class REXContextProduct
	{
		public REXInterfaceType Type = REXInterfaceType.Unknown;
		public Version Version;
		public string VersionName = "";
		public Dictionary<string, string> Data = new Dictionary<string, string>();
		public Dictionary<string, object> Objects = new Dictionary<string, object>();
	}

	/// <summary>
	/// The extension: its name, the references passed to it (run context, template path ...) and
	/// the result of its run, which the start reads back.
	/// </summary>
	public class REXContextExtension
	{
		public string Name = "";
		public Dictionary<string, object> References = new Dictionary<string, object>();
		public REXResultType Result = REXResultType.Unknown;
	}

	/// <summary>
	/// The engine's services, set by REXEnvironment.LoadEngine.
	/// </summary>
	public class REXContextEngine
	{
		public IREXSystem System;
		public IREXPreferences Preferences;
		public IREXUnits Units;
		public IREXRegionalSettings RegionalSettings;
	}

	/// <summary>
	/// The context of one run.
	/// </summary>
	public class REXContext
	{
		public REXContextControl Control = new REXContextControl();
		public REXContextProduct Product = new REXContextProduct();
		public REXContextExtension Extension = new REXContextExtension();
		public REXContextEngine Engine = new REXContextEngine();

		public REXContext()
		{
		}

		/// <summary>
		/// A new context filled from Source (its dictionaries copied, so that changes to this one
		/// do not reach Source).
		/// </summary>
		public REXContext(REXContext Source)
		{
			REXContext target = this;
			Set(ref target, ref Source, false);
		}

		/// <summary>
		/// A new context filled from the older application context form.
		/// </summary>
		public REXContext(REXApplicationContext Source)
		{
			REXContext target = this;
			Set(ref target, ref Source);
		}

		/// <summary>
		/// Fills Target from Source, sharing its dictionaries.
		/// </summary>
		public static void Set(ref REXContext Target, ref REXContext Source)
		{
			Set(ref Target, ref Source, true);
		}

		/// <summary>
		/// Fills Target from Source: control, product, extension name and references, and the
		/// loaded engine. With ShareReferences false the dictionaries are copied, so that changes
		/// to Target do not reach Source; the result is never copied.
		/// </summary>
		public static void Set(ref REXContext Target, ref REXContext Source, bool ShareReferences)
		{
			if (Target == null || Source == null || ReferenceEquals(Target, Source))
				return;
			REXContextControl control = Source.Control;
			Target.Control.Mode = control.Mode;
			Target.Control.ControlMode = control.ControlMode;
			Target.Control.Parent = control.Parent;
			Target.Control.Language = control.Language;
			Target.Control.CultureInfoName = control.CultureInfoName;
			Target.Control.UnitsSystem = control.UnitsSystem;
			Target.Control.EngineVersion = control.EngineVersion;
			Target.Control.InteractiveCommand = control.InteractiveCommand;
			if (control.Flags.UserInterface)
				Target.Control.UserInterface = control.UserInterface;
			Target.Product.Type = Source.Product.Type;
			Target.Product.Version = Source.Product.Version;
			Target.Product.VersionName = Source.Product.VersionName;
			Target.Extension.Name = Source.Extension.Name;
			if (ShareReferences)
			{
				Target.Control.References = control.References;
				Target.Product.Data = Source.Product.Data;
				Target.Product.Objects = Source.Product.Objects;
				Target.Extension.References = Source.Extension.References;
			}
			else
			{
				Target.Control.References = new Dictionary<string, object>(control.References);
				Target.Product.Data = new Dictionary<string, string>(Source.Product.Data);
				Target.Product.Objects = new Dictionary<string, object>(Source.Product.Objects);
				Target.Extension.References = new Dictionary<string, object>(Source.Extension.References);
			}
			Target.Engine.System = Source.Engine.System;
			Target.Engine.Preferences = Source.Engine.Preferences;
			Target.Engine.Units = Source.Engine.Units;
			Target.Engine.RegionalSettings = Source.Engine.RegionalSettings;
		}

		/// <summary>
		/// Fills Target from the older application context form.
		/// </summary>
		public static void Set(ref REXContext Target, ref REXApplicationContext Source)
		{
			if (Target == null || Source == null)
				return;
			Target.Extension.Name = Source.Name;
			Target.Control.Parent = Source.Parent;
			Target.Product.Type = Source.Product.Type;
			// The older form holds its data and objects by position; they are kept under "0", "1" ...
			if (Source.Product.Data != null)
				for (int i = 0; i < Source.Product.Data.Length; i++)
					Target.Product.Data[i.ToString()] = Source.Product.Data[i];
			if (Source.Product.Objects != null)
				for (int i = 0; i < Source.Product.Objects.Length; i++)
					Target.Product.Objects[i.ToString()] = Source.Product.Objects[i];
			Target.Engine.System = Source.System;
		}

		/// <summary>
		/// Fills the older application context form from Source.
		/// </summary>
		public static void Set(ref REXApplicationContext Target, ref REXContext Source)
		{
			if (Target == null || Source == null)
				return;
			Target.Name = Source.Extension.Name;
			Target.Parent = Source.Control.Parent;
			Target.Product.Type = Source.Product.Type;
			Target.Product.Data = new List<string>(Source.Product.Data.Values).ToArray();
			Target.Product.Objects = new List<object>(Source.Product.Objects.Values).ToArray();
			Target.System = Source.Engine.System;
		}
	}

	/// <summary>
	/// The host product in the application context form.
	/// </summary>
	public class REXProduct
	{
		public REXInterfaceType Type = REXInterfaceType.Unknown;
		public string[] Data = new string[0];
		public object[] Objects = new object[0];
	}

	/// <summary>
	/// The flat, older form of the run context that an application exposes as Context.
	/// </summary>
	public class REXApplicationContext
	{
		public string Name = "";
		public IWin32Window Parent;
		public REXProduct Product = new REXProduct();
		public IREXSystem System;
	}
}
