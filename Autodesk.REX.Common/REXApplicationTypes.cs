// The REX engine's application interfaces and messages (Autodesk.REX.Common): what a host or another
// module calls on a loaded application, its commands and events, and the loader of a module.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// An application, as a host calls it in the older context form.
	/// </summary>
	public interface IREXApplication
	{
		bool Create(ref REXApplicationContext AppContext);
		bool Modal(ref REXApplicationContext AppContext);
		bool Show();
		void Close();
		UserControl Control();
		object Event(ref REXEvent EventStruct);
		object Command(ref REXCommand CommandStruct);
	}

	/// <summary>
	/// An application, as a host or another module calls it with a run context.
	/// </summary>
	public interface IREXApplication2 : IREXApplication
	{
		bool Create(ref REXContext AppContext);
		bool Modal(ref REXContext AppContext);
	}

	/// <summary>
	/// A command sent to an application.
	/// </summary>
	public class REXCommand
	{
		public REXCommandType Command;
		public object CommandObject;

		public REXCommand()
		{
		}

		public REXCommand(REXCommandType Command)
		{
			this.Command = Command;
		}

		public REXCommand(REXCommandType Command, object CommandObject)
		{
			this.Command = Command;
			this.CommandObject = CommandObject;
		}
	}

	public enum REXEventType
	{
		None = 0,
		Preferences,
	}

	/// <summary>
	/// An event sent to an application.
	/// </summary>
	public class REXEvent
	{
		public REXEventType Event;
		public object EventObject;

		public REXEvent()
		{
		}

		public REXEvent(REXEventType Event)
		{
			this.Event = Event;
		}

		public REXEvent(REXEventType Event, object EventObject)
		{
			this.Event = Event;
			this.EventObject = EventObject;
		}
	}

	/// <summary>
	/// State of an application, answered to a Status command.
	/// </summary>
	public enum REXStatusType
	{
		Unknown = 0,
		Idle,
		Running,
		Ended,
	}

	/// <summary>
	/// The error that the user selected in the errors dialog.
	/// </summary>
	public class REXErrorsEventArgs : EventArgs
	{
		public REXErrorsEventArgs(REXError Error)
		{
			this.Error = Error;
		}

		public REXError Error { get; private set; }
		public string Name { get { return Error == null ? "" : Error.Name; } }
		public string Message { get { return Error == null ? "" : Error.Message; } }
		public object Data { get { return Error == null ? null : Error.Data; } }
		/// <summary>The object the error was reported with (a control or parameter to show).</summary>
		public object Tag { get { return Data; } }
		public REXErrorLevel Level { get { return Error == null ? REXErrorLevel.REX_MESSAGE_INFO : Error.Level; } }
	}

	public enum REXManagerEventType
	{
		None = 0,
		EngineChangeRegionalSettings,
		EngineLoadRegionalSettings,
	}

	/// <summary>
	/// An event of the engine's manager passed to the modules.
	/// </summary>
	public class REXManagerEventArgs : EventArgs
	{
		public REXManagerEventType Type;
	}

	/// <summary>
	/// A module's application loaded from its assembly.
	/// </summary>
	public class REXApplicationInstance
	{
		private IREXApplication2 extension;
		private Assembly assembly;

		/// <summary>The loaded application.</summary>
		public IREXApplication2 Extension
		{
			get { return extension; }
		}

		public Assembly Assembly
		{
			get { return assembly; }
		}

		/// <summary>
		/// Loads the assembly and creates the application of the given type name. Returns false when
		/// the file, the type or its creation fails.
		/// </summary>
		public bool LoadExtension(string AssemblyPath, string TypeName)
		{
			try
			{
				if (!File.Exists(AssemblyPath))
					return false;
				assembly = Assembly.LoadFrom(AssemblyPath);
				Type type = assembly.GetType(TypeName, false);
				if (type == null)
					return false;
				extension = Activator.CreateInstance(type) as IREXApplication2;
				return extension != null;
			}
			catch (Exception)
			{
				extension = null;
				return false;
			}
		}

		/// <summary>
		/// Closes and releases the application.
		/// </summary>
		public void FreeExtension()
		{
			if (extension != null)
			{
				try
				{
					extension.Close();
				}
				catch (Exception)
				{
				}
			}
			extension = null;
		}
	}

	/// <summary>
	/// Resolves assemblies of the engine and its modules from the engine's folders.
	/// </summary>
	public static class REXAssemblies
	{
		/// <summary>
		/// Looks for the requested assembly by file name in the engine folder, its Modules and Shared
		/// folders and the folder of the requesting assembly.
		/// </summary>
		public static Assembly Resolve(object sender, ResolveEventArgs args, string VersionName, Assembly ExecutingAssembly)
		{
			if (args == null || string.IsNullOrEmpty(args.Name))
				return null;
			if (ExecutingAssembly != null && args.Name == ExecutingAssembly.GetName().FullName)
				return ExecutingAssembly;
			string fileName = new AssemblyName(args.Name).Name;
			foreach (Assembly loaded in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (string.Equals(loaded.GetName().Name, fileName, StringComparison.OrdinalIgnoreCase))
					return loaded;
			}
			REXEnvironment env = new REXEnvironment(VersionName);
			List<string> folders = new List<string>();
			if (ExecutingAssembly != null && !string.IsNullOrEmpty(ExecutingAssembly.Location))
				folders.Add(Path.GetDirectoryName(ExecutingAssembly.Location));
			folders.Add(env.GetPath(REXEnvironment.PathType.REX));
			folders.Add(env.GetPath(REXEnvironment.PathType.Module));
			folders.Add(env.GetModulePath(REXEnvironment.PathType.Module, "Shared"));
			foreach (string folder in folders)
			{
				foreach (string extension in new string[] { ".dll", ".exe" })
				{
					string path = Path.Combine(folder, fileName + extension);
					if (File.Exists(path))
					{
						try
						{
							return Assembly.LoadFrom(path);
						}
						catch (Exception)
						{
						}
					}
				}
			}
			return null;
		}
	}

	/// <summary>
	/// Common services of the engine's foundation, created by name from its assembly.
	/// </summary>
	public interface IREXLocalCommon
	{
	}
}
