/*
 * Writes log messages through one shared logger to the Windows event log and, when a file path is
 * set, to a text file. The static Log methods fetch the lazily created instance and funnel into
 * WriteLog. WriteLog sends levels up to Notice to the event log, filters by the configured level,
 * then formats and appends a line to the file. The StartLogging variants reset configuration with
 * Configure before setting path, format, level and source name. Until one of them sets a path,
 * messages go only to the event log.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
namespace App.Logging
{
	internal class RexLogger
	{
		/// <summary>
		/// Lower numbers are more severe; WriteLog compares the numeric values, sending values up
		/// to Notice (4) to the event log and dropping values above Level once that event log write
		/// succeeded.
		/// </summary>
		public enum LogLevel
		{
			None = 0,
			Fatal = 1,
			Error = 2,
			Warning = 3,
			Notice = 4,
			Verbose = 5,
			Debug = 6
		}

		/// <summary>
		/// The numeric value becomes the event log entry category, and Fatal messages are always
		/// written as Secondary.
		/// </summary>
		public enum LogCategory
		{
			General = 0,
			Secondary = 1
		}

		public const string LogName = "Autodesk REX";

		public const string SourcePrefix = "AREX";

		public const string HostName = "Revit";

		public const string EngineName = "Engine";

		/// <summary>
		/// Empty means no file output; only the StartLogging variants that take a path set it, and
		/// Configure does not clear it.
		/// </summary>
		private string logFilePath = "";

		/// <summary>
		/// Has the form "AREX.&lt;name&gt;" once set; it names the event source that is created and
		/// prefixes each event log message.
		/// </summary>
		private string sourceName = "";

		private LogLevel currentLevel;

		private string logFormat;

		/// <summary>
		/// Maps each level to the short tag substituted for {level} in file lines; every Configure
		/// call rebuilds it.
		/// </summary>
		private Dictionary<LogLevel, string> levelTags;

		/// <summary>
		/// Created on the first GetInstance call; initialized records that, so creation happens
		/// once.
		/// </summary>
		private static RexLogger instance;

		private static bool initialized;

		/// <summary>
		/// Item entries are written at Error level, taking both the message text and the category
		/// from the item.
		/// </summary>
		private void WriteItem(Element item)
		{
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(item), EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.TaGeQF0Fj(item));
		}

		private void WriteItemCategory(Element item, LogCategory category)
		{
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(item), category);
		}

		/// <summary>
		/// Joins the item text and the caller's message with " : ".
		/// </summary>
		private void WriteItemMessage(Element item, string message)
		{
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(item) + " : " + message, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.TaGeQF0Fj(item));
		}

		private void WriteItemMessageCategory(Element item, string message, LogCategory category)
		{
			WriteLog(LogLevel.Error, message, category);
		}

		public static void LogItem(Element item)
		{
			GetInstance().WriteItem(item);
		}

		public static void LogItemCategory(Element item, LogCategory category)
		{
			GetInstance().WriteItemCategory(item, category);
		}

		public static void LogItemException(Element item, Exception exception)
		{
			GetInstance().WriteItemMessage(item, FormatException(exception));
		}

		public static void LogItemExceptionMessage(Element item, string message, Exception exception)
		{
			GetInstance().WriteItemMessage(item, message + " : " + FormatException(exception));
		}

		public static void LogItemExceptionWithCategory(Element item, Exception exception, LogCategory category)
		{
			GetInstance().WriteItemMessageCategory(item, FormatException(exception), category);
		}

		public static void LogItemMessage(Element item, string message)
		{
			GetInstance().WriteItemMessage(item, message);
		}

		public static void LogItemMessageWithCategory(Element item, string message, LogCategory category)
		{
			GetInstance().WriteItemMessageCategory(item, message, category);
		}

		/// <summary>
		/// Object entries are written at Warning in the General category, so with the default Error
		/// level they reach the event log but not the file when the event log write succeeds.
		/// </summary>
		private void WriteObject(Item item)
		{
			WriteLog(LogLevel.Warning, g.p.AbornTGat(item), LogCategory.General);
		}

		private void WriteObjectMessage(Item item, string message)
		{
			WriteLog(LogLevel.Warning, g.p.AbornTGat(item) + " : " + message, LogCategory.General);
		}

		public static void LogObject(Item item)
		{
			GetInstance().WriteObject(item);
		}

		public static void LogObjectWithMessage(Item item, string message)
		{
			GetInstance().WriteObjectMessage(item, message);
		}

		public LogLevel Level
		{
			get
			{
				return currentLevel;
			}
			set
			{
				currentLevel = value;
			}
		}

		public string Format
		{
			get
			{
				return logFormat;
			}
			set
			{
				logFormat = value;
			}
		}

		/// <summary>
		/// Resets Level to Error and Format to the default template and rebuilds the tags; the file
		/// path and source name keep their values.
		/// </summary>
		public void Configure()
		{
			Level = LogLevel.Error;
			levelTags = new Dictionary<LogLevel, string>();
			// Every level that can reach the file branch has a tag.
			levelTags[LogLevel.Fatal] = "[F]";
			levelTags[LogLevel.Debug] = "[D]";
			levelTags[LogLevel.Verbose] = "[L]";
			levelTags[LogLevel.Notice] = "[N]";
			levelTags[LogLevel.Warning] = "[W]";
			levelTags[LogLevel.Error] = "[E]";
			Format = "{date} {time} - {level} - {message}";
		}

		public static RexLogger GetInstance()
		{
			if (!initialized)
			{
				instance = new RexLogger();
				instance.Configure();
				initialized = true;
			}
			return instance;
		}

		/// <summary>
		/// Configure runs again here, so a level or format set earlier returns to the defaults,
		/// while a file path from an earlier StartLogging call stays in effect.
		/// </summary>
		public static void StartLogging(string source)
		{
			GetInstance().Configure();
			GetInstance().SetSourceName(source);
		}

		public static void StartLoggingWithFile(string source, string filePath)
		{
			GetInstance().Configure();
			GetInstance().logFilePath = filePath;
			GetInstance().SetSourceName(source);
		}

		public static void StartLoggingWithFormat(string source, string filePath, string format)
		{
			GetInstance().Configure();
			GetInstance().logFilePath = filePath;
			GetInstance().Format = format;
			GetInstance().SetSourceName(source);
		}

		public static void StartLoggingFull(string source, string filePath, string format, LogLevel level)
		{
			GetInstance().Configure();
			GetInstance().logFilePath = filePath;
			GetInstance().Format = format;
			GetInstance().Level = level;
			GetInstance().SetSourceName(source);
		}

		/// <summary>
		/// Builds "message; StackTrace: trace"; a null StackTrace, as on an exception never thrown,
		/// concatenates as empty text.
		/// </summary>
		public static string FormatException(Exception exception)
		{
			return exception.Message + "; StackTrace: " + exception.StackTrace;
		}

		/// <summary>
		/// Uses the current Level, so the message always passes the level filter.
		/// </summary>
		public static void LogMessage(string message)
		{
			GetInstance().WriteDefault(message);
		}

		public static void LogMessageWithException(string message, Exception exception)
		{
			GetInstance().WriteDefault(message + ": " + FormatException(exception));
		}

		public static void LogAtLevel(LogLevel level, string message)
		{
			GetInstance().WriteLog(level, message, LogCategory.General);
		}

		public static void LogAtLevelWithCategory(LogLevel level, string message, LogCategory category)
		{
			GetInstance().WriteLog(level, message, category);
		}

		public static void LogAtLevelException(LogLevel level, string message, Exception exception)
		{
			GetInstance().WriteLog(level, message + ": " + FormatException(exception), LogCategory.General);
		}

		public static void LogAtLevelExceptionWithCategory(LogLevel level, string message, Exception exception, LogCategory category)
		{
			GetInstance().WriteLog(level, message + ": " + FormatException(exception), category);
		}

		protected void WriteLog(LogLevel level, string message, LogCategory category)
		{
			// Gives the logger a source name even when no StartLogging call was made.
			if (sourceName == "")
			{
				SetSourceName("");
			}
			try
			{
				// flag stays true for Verbose and Debug, which never reach the event log, and
				// becomes false only when the event log write failed; the level filter is then
				// skipped so the message still reaches the file. With Level Error (2), a Warning
				// (3) goes to the event log only, an Error (2) to both, a Debug (6) to neither.
				bool flag = true;
				if (level <= LogLevel.Notice)
				{
					flag = WriteEventLog(level, message, category);
				}
				if (flag && level > Level)
				{
					return;
				}
				if (logFilePath != "")
				{
					// Placeholders are replaced with {message} last, so placeholder text inside
					// the message is not expanded; a default line reads "<short date> <short time>
					// - [E] - text" in the current culture.
					string format = Format;
					DateTime now = DateTime.Now;
					string text = now.ToShortDateString();
					string text2 = DateTime.Now.ToShortTimeString();
					format = format.Replace("{date}", text);
					format = format.Replace("{time}", text2);
					format = format.Replace("{level}", levelTags[level]);
					format = format.Replace("{message}", message);
					// The writer is opened, written and closed for each message, so no file handle
					// stays open between calls.
					StreamWriter streamWriter = File.Exists(logFilePath) ? File.AppendText(logFilePath) : File.CreateText(logFilePath);
					streamWriter.WriteLine(format);
					streamWriter.Close();
				}
			}
			catch (Exception)
			{
				// A failure while formatting or writing the file is reported as a generic Error
				// event, and the result of that write is ignored.
				WriteEventLog(LogLevel.Error, "Write error to log file", LogCategory.General);
			}
		}

		/// <summary>
		/// Returns true only when the entry was written; any exception yields false.
		/// </summary>
		protected bool WriteEventLog(LogLevel level, string message, LogCategory requestedCategory)
		{
			try
			{
				EventLog val = new EventLog();
				// The source is created only when neither the log nor the source exists yet.
				if (!EventLog.Exists(LogName) && !EventLog.Exists(sourceName))
				{
					EventSourceCreationData val2 = new EventSourceCreationData(sourceName, LogName);
					EventLog.CreateEventSource(val2);
					val.ModifyOverflowPolicy(OverflowAction.OverwriteOlder, 1);
				}
				val.Source = "AREX";
				val.Log = LogName;
				// Levels without a case fall back to Information; Fatal becomes an Error entry in
				// the Secondary category.
				EventLogEntryType type = EventLogEntryType.Information;
				LogCategory category = requestedCategory;
				switch (level)
				{
				case LogLevel.Warning:
					type = EventLogEntryType.Warning;
					break;
				case LogLevel.Notice:
					type = EventLogEntryType.Information;
					break;
				case LogLevel.Error:
					type = EventLogEntryType.Error;
					break;
				case LogLevel.Fatal:
					type = EventLogEntryType.Error;
					category = LogCategory.Secondary;
					break;
				}
				// The text is prefixed with the source name, e.g. "AREX.Beam - message"; the event
				// id is 0 and the category is the enum's numeric value.
				val.WriteEntry(sourceName + " - " + message, type, 0, (short)category);
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// An empty name falls back to the executing assembly's name, and the prefix is added
		/// either way, e.g. "Beam" becomes "AREX.Beam".
		/// </summary>
		private void SetSourceName(string name)
		{
			if (name == "")
			{
				name = Assembly.GetExecutingAssembly().GetName().Name;
			}
			sourceName = "AREX." + name;
		}

		private void WriteDefault(string message)
		{
			WriteLog(currentLevel, message, LogCategory.General);
		}
	}
}
