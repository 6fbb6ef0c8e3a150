/*
 * Formats log lines and writes each one both to the trace listeners and to a log file. Most entry
 * points lead into Write(Severity, Message), which adds the local time, the severity and the
 * shared source and category prefixes before calling WriteLine. Write(string) and BeginEntry call
 * WriteLine directly, without those parts. Source and category are static, so once set they apply
 * to every later line from any caller.
 */
using System;
using System.Diagnostics;
using System.IO;

namespace Logging
{
	/// <summary>
	/// The extensions' log: lines with time, source, category and severity, written to REX.log in
	/// the temporary folder (or the file named by REX_LOG) and to the trace listeners.
	/// </summary>
	public static class Logger
	{
		public enum LogSeverity
		{
			Error = 0,
			EXC = Error,
			Warning = 1,
			Information = 2,
			Info = Information,
		}

		/// <summary>Whether an entry of a catalogue is logged.</summary>
		public enum ActivationState
		{
			Inactive = 0,
			Active = 1,
		}

		/// <summary>
		/// Held across both outputs, so lines from concurrent callers come out whole and in the
		/// same order in the trace and in the file.
		/// </summary>
		private static readonly object sync = new object();
		/// <summary>
		/// Empty drops the prefix; SetSource and SetCategory turn null into empty, so the format
		/// below never sees null.
		/// </summary>
		private static string source = "";
		private static string category = "";

		private static string FilePath
		{
			get
			{
				// Read on every write, so changing REX_LOG while running sends later lines to the
				// new file.
				string file = Environment.GetEnvironmentVariable("REX_LOG");
				return string.IsNullOrEmpty(file) ? Path.Combine(Path.GetTempPath(), "REX.log") : file;
			}
		}

		public static void SetSource(string Source)
		{
			source = Source ?? "";
		}

		public static void SetCategory(string Category)
		{
			category = Category ?? "";
		}

		public static void WriteLine(string Text)
		{
			lock (sync)
			{
				System.Diagnostics.Trace.WriteLine(Text);
				// A failed append, such as a locked or unwritable file, is swallowed so logging
				// never throws to the caller; the trace line above has already been written.
				try
				{
					File.AppendAllText(FilePath, Text + Environment.NewLine);
				}
				catch (Exception)
				{
				}
			}
		}

		public static void Write(string Text)
		{
			WriteLine(Text);
		}

		public static void Write(LogSeverity Severity, string Message)
		{
			// With source "Col", an empty category and Warning, the message "x" becomes the
			// timestamp followed by " [Warning] Col: x".
			WriteLine(string.Format("{0:yyyy-MM-dd HH:mm:ss} [{1}] {2}{3}{4}", DateTime.Now, Severity, source == "" ? "" : source + ": ", category == "" ? "" : category + ": ", Message));
		}

		public static void Write(LogSeverity Severity, string Message, Exception Exc)
		{
			// The exception is joined through its ToString, so its type, message and stack trace
			// follow the message after one space.
			Write(Severity, Exc == null ? Message : Message + " " + Exc);
		}

		public static void WriteException(LogSeverity Severity, string Message, Exception Exc)
		{
			Write(Severity, Message, Exc);
		}

		public static void Log(string Message)
		{
			Write(LogSeverity.Information, Message);
		}

		public static void Log(string Message, Exception Exc)
		{
			Write(LogSeverity.Error, Message, Exc);
		}

		public static void Log(LogSeverity Severity, string Message)
		{
			Write(Severity, Message);
		}

		public static void Log(LogSeverity Severity, string Message, Exception Exc)
		{
			Write(Severity, Message, Exc);
		}

		public static void LogException(string Message, Exception Exc)
		{
			Write(LogSeverity.Error, Message, Exc);
		}

		public static void Error(string Message)
		{
			Write(LogSeverity.Error, Message);
		}

		public static void Info(string Message, Exception Exc)
		{
			Write(LogSeverity.Information, Message, Exc);
		}

		public static void Trace(string Message)
		{
			Write(LogSeverity.Information, Message);
		}

		public static void BeginEntry(string Title)
		{
			WriteLine("---- " + Title);
		}

		public static void AddLog(string Message)
		{
			Write(LogSeverity.Information, Message);
		}

		public static void AddLogWarning(LogSeverity Severity, string Message)
		{
			Write(LogSeverity.Warning, Message);
		}

		public static void AddLogError(LogSeverity Severity, string Message, Exception Exc)
		{
			Write(Severity, Message, Exc);
		}
	}
}
