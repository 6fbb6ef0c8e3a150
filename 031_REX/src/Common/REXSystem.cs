using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Autodesk.REX.Common;

namespace REX.Common
{
	/// <summary>
	/// The extension's side of the engine system: the engine's tools, errors and resources
	/// (SystemBase), the licence level, the extension's preferences, units and regional settings,
	/// and saving and loading of the extension's data and results to files, strings and a stack.
	/// </summary>
	public class REXSystem
	{
		public enum DataOperationType
		{
			Data = 0,
			Results,
			All,
			Operation
		}

		/// <summary>
		/// Messages of the system that a caller may show.
		/// </summary>
		public enum SystemMesageType
		{
			Validity = 0,
			NewerExtensionData
		}

		private readonly REXExtension extension;
		private IREXSystem localSystem;
		private REXPreferences preferences;
		private REXUnits units;
		private REXRegionalSettings regionalSettings;
		private readonly Stack<byte[]> dataStack = new Stack<byte[]>();

		public REXSystem(REXExtension Ext)
		{
			extension = Ext;
		}

		private REXContext Context
		{
			get { return extension == null ? null : extension.ThisContext; }
		}

		/// <summary>
		/// The engine system of the run context; an engine of its own when the context has none.
		/// </summary>
		public IREXSystem SystemBase
		{
			get
			{
				REXContext context = Context;
				if (context != null && context.Engine.System != null)
					return context.Engine.System;
				if (localSystem == null)
				{
					REXEnvironment environment = new REXEnvironment(context == null ? "" : context.Control.EngineVersion);
					localSystem = new Autodesk.REX.Core.REXEngine(environment).System;
				}
				return localSystem;
			}
		}

		/// <summary>The engine's error list.</summary>
		public IREXSystemErrors Errors
		{
			get { return SystemBase.Errors; }
		}

		/// <summary>
		/// Licence level of the installation, as the engine reports it.
		/// </summary>
		public REXLevel Level
		{
			get { return SystemBase.Level; }
		}

		public REXPreferences Preferences
		{
			get
			{
				if (preferences == null)
					preferences = new REXPreferences(extension);
				if (preferences.PreferencesBase == null && Context != null)
					preferences.PreferencesBase = Context.Engine.Preferences;
				return preferences;
			}
		}

		public REXUnits Units
		{
			get
			{
				if (units == null)
					units = new REXUnits(extension);
				if (units.UnitsBase == null && Context != null)
					units.UnitsBase = Context.Engine.Units;
				return units;
			}
		}

		public REXRegionalSettings RegionalSettings
		{
			get
			{
				if (regionalSettings == null)
					regionalSettings = new REXRegionalSettings(extension);
				if (regionalSettings.RegionalSettingsBase == null && Context != null)
				{
					IREXPreferences2 preferences2 = Context.Engine.Preferences as IREXPreferences2;
					if (preferences2 != null)
						regionalSettings.RegionalSettingsBase = preferences2.RegionalSettings;
				}
				return regionalSettings;
			}
		}

		/// <summary>
		/// Whether errors (level Error or worse) were reported; the entry by which a close hides the
		/// manager ("ManagerCommand_Hide") is no error.
		/// </summary>
		public bool HasErrors()
		{
			foreach (REXError error in SystemBase.Errors.Items)
			{
				if (error.Name != "ManagerCommand_Hide" && error.Level >= REXErrorLevel.Error)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Text of a system message, with {0}, {1} ... for the caller's values.
		/// </summary>
		public string SystemMessage(SystemMesageType Type)
		{
			switch (Type)
			{
				case SystemMesageType.Validity:
					return "This version of Extensions {1} has expired on {0}";
				case SystemMesageType.NewerExtensionData:
					return "The data was saved by a newer version of the extension and cannot be read.";
			}
			return "";
		}

		public string GetCaption(string AdditionalText)
		{
			string caption = "";
			if (extension != null)
				caption = extension.OnGetExtensionName(REXExtensionNameContext.Name);
			if (string.IsNullOrEmpty(caption) && Context != null)
				caption = Context.Extension.Name;
			if (!string.IsNullOrEmpty(AdditionalText))
				caption = string.IsNullOrEmpty(caption) ? AdditionalText : caption + " - " + AdditionalText;
			return caption ?? "";
		}

		/// <summary>
		/// Puts the caption on the extension's main form.
		/// </summary>
		public void SetCaption()
		{
			if (extension != null && extension.GetForm() != null)
				extension.GetForm().Text = GetCaption(null);
		}

		/// <summary>
		/// Puts the caption with an additional text (e.g. the current page) on the main form.
		/// </summary>
		public void SetCaptionFull(string AdditionalText)
		{
			if (extension != null && extension.GetForm() != null)
				extension.GetForm().Text = GetCaption(AdditionalText);
		}

		public void About()
		{
			string text = GetCaption(null);
			if (extension != null && extension.ThisApplication != null)
				text += Environment.NewLine + extension.ThisApplication.GetVersion(REXVersionType.Main);
			MessageBox.Show(extension == null ? null : extension.GetWindowForParent(), text, GetCaption(null));
		}

		/// <summary>
		/// Opens the extension's help file (Help.chm or Help.html in the module's folder) when there
		/// is one.
		/// </summary>
		public void Help()
		{
			if (Context == null)
				return;
			REXEnvironment environment = new REXEnvironment(Context.Control.EngineVersion);
			string folder = environment.GetModulePath(REXEnvironment.PathType.Module, Context.Extension.Name);
			foreach (string name in new string[] { "Help.chm", "Help.html" })
			{
				string file = Path.Combine(folder, name);
				if (File.Exists(file))
				{
					System.Diagnostics.Process.Start(file);
					return;
				}
			}
		}

		public void ShowDebugMessage(string Source, string Message)
		{
			System.Diagnostics.Debug.WriteLine(Source + ": " + Message);
		}

		/// <summary>
		/// Writes the data and/or results of the extension.
		/// </summary>
		private bool Save(BinaryWriter Writer, DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			bool result = true;
			if (Operation != DataOperationType.Results)
			{
				REXExtensionData data = extension.GetData();
				Writer.Write(data != null);
				if (data != null)
					result &= data.Save(ref Writer, Mode);
			}
			if (Operation != DataOperationType.Data)
			{
				REXExtensionData results = extension.GetResults();
				Writer.Write(results != null);
				if (results != null)
					result &= results.Save(ref Writer, Mode);
			}
			return result;
		}

		private bool Load(BinaryReader Reader, DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			bool result = true;
			if (Operation != DataOperationType.Results && Reader.ReadBoolean())
			{
				REXExtensionData data = extension.GetData();
				result &= data != null && data.Load(ref Reader, Mode);
			}
			if (Operation != DataOperationType.Data && Reader.BaseStream.Position < Reader.BaseStream.Length && Reader.ReadBoolean())
			{
				REXExtensionData results = extension.GetResults();
				result &= results != null && results.Load(ref Reader, Mode);
			}
			return result;
		}

		public bool SaveToFile(string FileName)
		{
			return SaveToFile(FileName, DataOperationType.All);
		}

		public bool SaveToFile(string FileName, DataOperationType Operation)
		{
			if (extension == null || string.IsNullOrEmpty(FileName))
				return false;
			try
			{
				using (FileStream stream = new FileStream(FileName, FileMode.Create, FileAccess.Write))
				using (BinaryWriter writer = new BinaryWriter(stream))
				{
					return Save(writer, Operation, REXExtensionData.DataMode.ModeFile);
				}
			}
			catch (Exception ex)
			{
				SystemBase.Errors.AddError("REXSaveToFile", ex.Message, FileName, REXErrorLevel.Error);
				return false;
			}
		}

		/// <summary>
		/// Asks for a file name when Dialog is true, then saves to it.
		/// </summary>
		public bool SaveToFile(bool Dialog)
		{
			if (!Dialog)
				return false;
			using (SaveFileDialog dialog = new SaveFileDialog())
			{
				dialog.Filter = "REX files (*.rex)|*.rex|All files (*.*)|*.*";
				if (dialog.ShowDialog(extension == null ? null : extension.GetWindowForParent()) != DialogResult.OK)
					return false;
				return SaveToFile(dialog.FileName, DataOperationType.All);
			}
		}

		public bool LoadFromFile(string FileName)
		{
			return LoadFromFile(FileName, DataOperationType.All);
		}

		public bool LoadFromFile(string FileName, DataOperationType Operation)
		{
			if (extension == null || string.IsNullOrEmpty(FileName) || !File.Exists(FileName))
				return false;
			try
			{
				using (FileStream stream = new FileStream(FileName, FileMode.Open, FileAccess.Read))
				using (BinaryReader reader = new BinaryReader(stream))
				{
					return Load(reader, Operation, REXExtensionData.DataMode.ModeFile);
				}
			}
			catch (Exception ex)
			{
				SystemBase.Errors.AddError("REXLoadFromFile", ex.Message, FileName, REXErrorLevel.Error);
				return false;
			}
		}

		/// <summary>
		/// Asks for a file when Dialog is true, then loads from it.
		/// </summary>
		public bool LoadFromFile(bool Dialog)
		{
			if (!Dialog)
				return false;
			using (OpenFileDialog dialog = new OpenFileDialog())
			{
				dialog.Filter = "REX files (*.rex)|*.rex|All files (*.*)|*.*";
				if (dialog.ShowDialog(extension == null ? null : extension.GetWindowForParent()) != DialogResult.OK)
					return false;
				return LoadFromFile(dialog.FileName, DataOperationType.All);
			}
		}

		/// <summary>
		/// Saves everything to a new temporary file and returns its path ("" on failure).
		/// </summary>
		public string SaveToTempFile()
		{
			string file = Path.Combine(Path.GetTempPath(), "REX_" + Guid.NewGuid().ToString("N") + ".rex");
			return SaveToFile(file, DataOperationType.All) ? file : "";
		}

		public bool SaveToString(ref string[] Strings, DataOperationType Operation)
		{
			return SaveToStringEx(ref Strings, Operation, REXExtensionData.DataMode.ModeObject);
		}

		public bool SaveToStringEx(ref string[] Strings, DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			if (extension == null)
				return false;
			BinaryWriter writer = REXSerialization.CreateBinaryWriter();
			bool result = Save(writer, Operation, Mode);
			return REXSerialization.SaveToString(ref Strings, writer) && result;
		}

		public bool LoadFromString(ref string[] Strings, DataOperationType Operation)
		{
			return LoadFromStringEx(ref Strings, Operation, REXExtensionData.DataMode.ModeObject);
		}

		public bool LoadFromStringEx(ref string[] Strings, DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			if (extension == null)
				return false;
			BinaryReader reader = REXSerialization.CreateBinaryReader(ref Strings);
			if (reader == null)
				return false;
			return Load(reader, Operation, Mode);
		}

		public bool CheckExtensionModuleData(ref string[] Strings, DataOperationType Operation)
		{
			return CheckExtensionModuleDataEx(ref Strings, Operation, REXExtensionData.DataMode.ModeObject);
		}

		/// <summary>
		/// Whether the strings hold data that this extension module can read: the header of the
		/// data part is read and checked against the module.
		/// </summary>
		public bool CheckExtensionModuleDataEx(ref string[] Strings, DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			if (extension == null)
				return false;
			try
			{
				BinaryReader reader = REXSerialization.CreateBinaryReader(ref Strings);
				if (reader == null)
					return false;
				if (Operation == DataOperationType.Results)
					return true;
				if (!reader.ReadBoolean())
					return true;
				REXExtensionData data = extension.GetData();
				return data != null && data.LoadHeader(ref reader, Mode, true);
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Keeps a copy of the data and/or results, to be put back by DataStackPop.
		/// </summary>
		public bool DataStackPush(DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			if (extension == null)
				return false;
			using (MemoryStream stream = new MemoryStream())
			{
				BinaryWriter writer = new BinaryWriter(stream);
				bool result = Save(writer, Operation, Mode);
				writer.Flush();
				dataStack.Push(stream.ToArray());
				return result;
			}
		}

		public bool DataStackPop(DataOperationType Operation, REXExtensionData.DataMode Mode)
		{
			if (extension == null || dataStack.Count == 0)
				return false;
			using (MemoryStream stream = new MemoryStream(dataStack.Pop()))
			{
				return Load(new BinaryReader(stream), Operation, Mode);
			}
		}
	}
}
