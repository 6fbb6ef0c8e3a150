using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
namespace App.Logging
{
	internal class RexLogger
	{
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

		public enum LogCategory
		{
			General = 0,
			Secondary = 1
		}

		public const string LogName = "Autodesk REX";

		public const string SourcePrefix = "AREX";

		public const string HostName = "Revit";

		public const string EngineName = "Engine";

		private string logFilePath = "";

		private string sourceName = "";

		private LogLevel currentLevel;

		private string logFormat;

		private Dictionary<LogLevel, string> levelTags;

		/// <summary>
		/// Lazily created on first GetInstance with no locking, so concurrent first calls from
		/// different threads could each build an instance.
		/// </summary>
		private static RexLogger instance;

		private static bool initialized;

		private void WriteItem(Element b)
		{
			// Item-based overloads always log at Error level.
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(b), EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.TaGeQF0Fj(b));
		}

		private void WriteItemCategory(Element b, LogCategory e)
		{
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(b), e);
		}

		private void WriteItemMessage(Element b, string e)
		{
			WriteLog(LogLevel.Error, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.SaTr5uJJi(b) + " : " + e, EYJXe1D3OxOXMscoTd.mhmAcGvDM93egZZojl.TaGeQF0Fj(b));
		}

		private void WriteItemMessageCategory(Element b, string e, LogCategory h)
		{
			WriteLog(LogLevel.Error, e, h);
		}

		public static void LogItem(Element b)
		{
			GetInstance().WriteItem(b);
		}

		public static void LogItemCategory(Element b, LogCategory e)
		{
			GetInstance().WriteItemCategory(b, e);
		}

		public static void LogItemException(Element b, Exception e)
		{
			GetInstance().WriteItemMessage(b, FormatException(e));
		}

		public static void LogItemExceptionMessage(Element b, string e, Exception h)
		{
			GetInstance().WriteItemMessage(b, e + " : " + FormatException(h));
		}

		public static void LogItemExceptionWithCategory(Element b, Exception e, LogCategory h)
		{
			GetInstance().WriteItemMessageCategory(b, FormatException(e), h);
		}

		public static void LogItemMessage(Element b, string e)
		{
			GetInstance().WriteItemMessage(b, e);
		}

		public static void LogItemMessageWithCategory(Element b, string e, LogCategory h)
		{
			GetInstance().WriteItemMessageCategory(b, e, h);
		}

		private void WriteObject(Item b)
		{
			// Object-based overloads always log at Warning level in the General category.
			WriteLog(LogLevel.Warning, g.p.AbornTGat(b), LogCategory.General);
		}

		private void WriteObjectMessage(Item b, string e)
		{
			WriteLog(LogLevel.Warning, g.p.AbornTGat(b) + " : " + e, LogCategory.General);
		}

		public static void LogObject(Item b)
		{
			GetInstance().WriteObject(b);
		}

		public static void LogObjectWithMessage(Item b, string e)
		{
			GetInstance().WriteObjectMessage(b, e);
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
		/// Resets level to Error and the file format to the default, so every StartLogging variant
		/// discards earlier Level and Format settings before applying its own arguments.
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

		public static void StartLogging(string b)
		{
			GetInstance().Configure();
			GetInstance().SetSourceName(b);
		}

		public static void StartLoggingWithFile(string b, string e)
		{
			GetInstance().Configure();
			// An empty path, the default, turns off file output and leaves only the event log.
			GetInstance().logFilePath = e;
			GetInstance().SetSourceName(b);
		}

		public static void StartLoggingWithFormat(string b, string e, string h)
		{
			GetInstance().Configure();
			GetInstance().logFilePath = e;
			GetInstance().Format = h;
			GetInstance().SetSourceName(b);
		}

		public static void StartLoggingFull(string b, string e, string h, LogLevel i)
		{
			GetInstance().Configure();
			GetInstance().logFilePath = e;
			GetInstance().Format = h;
			GetInstance().Level = i;
			GetInstance().SetSourceName(b);
		}

		public static string FormatException(Exception b)
		{
			return b.Message + "; StackTrace: " + b.StackTrace;
		}

		public static void LogMessage(string b)
		{
			GetInstance().WriteDefault(b);
		}

		public static void LogMessageWithException(string b, Exception e)
		{
			GetInstance().WriteDefault(b + ": " + FormatException(e));
		}

		public static void LogAtLevel(LogLevel b, string e)
		{
			GetInstance().WriteLog(b, e, LogCategory.General);
		}

		public static void LogAtLevelWithCategory(LogLevel b, string e, LogCategory h)
		{
			GetInstance().WriteLog(b, e, h);
		}

		public static void LogAtLevelException(LogLevel b, string e, Exception h)
		{
			GetInstance().WriteLog(b, e + ": " + FormatException(h), LogCategory.General);
		}

		public static void LogAtLevelExceptionWithCategory(LogLevel b, string e, Exception h, LogCategory i)
		{
			GetInstance().WriteLog(b, e + ": " + FormatException(h), i);
		}

		protected void WriteLog(LogLevel b, string e, LogCategory h)
		{
			// Falls back to the executing assembly name so entries never go out with an empty
			// source.
			if (sourceName == "")
			{
				SetSourceName("");
			}
			try
			{
				bool flag = true;
				// Fatal through Notice always go to the event log regardless of Level; Verbose and
				// Debug never do.
				if (b <= LogLevel.Notice)
				{
					flag = WriteEventLog(b, e, h);
				}
				// The level filter applies only after a successful event log write; if that write
				// failed, the message goes to the file even when above Level, so it is not lost.
				if (flag && b > Level)
				{
					return;
				}
				if (logFilePath != "")
				{
					string format = Format;
					DateTime now = DateTime.Now;
					string text = now.ToShortDateString();
					string text2 = DateTime.Now.ToShortTimeString();
					format = format.Replace("{date}", text);
					format = format.Replace("{time}", text2);
					format = format.Replace("{level}", levelTags[b]);
					format = format.Replace("{message}", e);
					// The file is opened and closed for every message, keeping no handle between
					// writes.
					StreamWriter streamWriter = File.Exists(logFilePath) ? File.AppendText(logFilePath) : File.CreateText(logFilePath);
					streamWriter.WriteLine(format);
					streamWriter.Close();
				}
			}
			catch (Exception)
			{
				// Any file or formatting failure is reported to the event log instead of being
				// raised to the caller.
				WriteEventLog(LogLevel.Error, "Write error to log file", LogCategory.General);
			}
		}

		protected bool WriteEventLog(LogLevel b, string e, LogCategory h)
		{
			try
			{
				EventLog val = new EventLog();
				// Creating a source needs administrative rights; without them the exception is
				// swallowed and false returned.
				if (!EventLog.Exists(LogName) && !EventLog.Exists(sourceName))
				{
					EventSourceCreationData val2 = new EventSourceCreationData(sourceName, LogName);
					EventLog.CreateEventSource(val2);
					val.ModifyOverflowPolicy(OverflowAction.OverwriteOlder, 1);
				}
				// Entries are written under the fixed prefix source, while sourceName goes into
				// the message text; e.g. name "Frame" gives "AREX.Frame - text".
				val.Source = "AREX";
				val.Log = LogName;
				EventLogEntryType type = EventLogEntryType.Information;
				LogCategory category = h;
				switch (b)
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
					// Fatal is shown as an Error entry and marked apart by forcing the Secondary
					// category.
					category = LogCategory.Secondary;
					break;
				}
				val.WriteEntry(sourceName + " - " + e, type, 0, (short)category);
				return true;
			}
			catch
			{
				return false;
			}
		}

		private void SetSourceName(string b)
		{
			if (b == "")
			{
				b = Assembly.GetExecutingAssembly().GetName().Name;
			}
			sourceName = "AREX." + b;
		}

		private void WriteDefault(string b)
		{
			// Messages without a level use the current threshold, so they always pass the level
			// filter.
			WriteLog(currentLevel, b, LogCategory.General);
		}
	}
}
