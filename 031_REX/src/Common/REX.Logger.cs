/*
 * Writes log messages through one shared logger instance to the Windows event log and to an
 * optional text file. The static Set overloads first restore defaults with Init and then set the
 * source, file, format and level. The static Log overloads all route through LogTo, which sends
 * NOTICE-or-more-severe messages to the event log, filters by LogLevel, fills the Format
 * placeholders and appends one line to the file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Diagnostics;
using System.Reflection;

namespace REX.Common
{
  internal class REXLogger
  {
    public const string LOG_NAME = "Autodesk REX";
    public const string LOG_REX = "AREX";
    public const string LOG_REVIT = "Revit";
    public const string LOG_ENGINE = "Engine";

    private string fileRef = "";
    private string srcName = "";

    //Log level
    public enum Level { OFF=0, CRITICAL, ERROR, WARNING, NOTICE, LOG, DEBUG, Error = ERROR };
    /// <summary>
    /// Lower values are more severe (CRITICAL is 1, DEBUG is 6), so a message passes the filter
    /// when its level is not greater than this one.
    /// </summary>
    private Level lev;

    //LogCategory
    public enum LogCategory { NORMAL=0, CRITICAL};

    //Format
    string fmt;
    Dictionary<Level, string> levMap;

    /* Property */
    public Level LogLevel { get { return lev; } set { lev = value; } }
    public string Format { get { return fmt; } set { fmt = value; } }
    
    /* Singleton class parts */
    private static REXLogger instance;
    /// <summary>
    /// GetInstance sets this on first use, so its own Init call runs only once.
    /// </summary>
    private static bool created = false;

    /// <summary>
    /// Restores the level to ERROR and resets the level tags and format, but leaves fileRef and
    /// srcName unchanged, so a later Set(src) keeps the file chosen earlier.
    /// </summary>
    public void Init()
    {
      //Init default state
      LogLevel = Level.ERROR;
      

      levMap = new Dictionary<Level, string>();
      levMap[Level.DEBUG]   = "[D]";
      levMap[Level.LOG]     = "[L]";
      levMap[Level.NOTICE]  = "[N]";
      levMap[Level.WARNING] = "[W]";
      levMap[Level.ERROR]   = "[E]";
      levMap[Level.CRITICAL] = "[C]";
      Format = "{date} {time} - {level} - {message}";
    }
    public static REXLogger GetInstance()
    {
      if (!created)
      {
        instance = new REXLogger();
        instance.Init();
        created = true;
      }
      return instance;
    }

    //Set the log source
    public static void Set(string src)
    {
      // Because Init runs first, every Set overload drops any level or format set before it unless
      // that value is passed again.
      REXLogger.GetInstance().Init();
      REXLogger.GetInstance().setSource(src);
    }
    public static void Set(string src, string filename)
    {
      REXLogger.GetInstance().Init();
      REXLogger.GetInstance().fileRef = filename;
      REXLogger.GetInstance().setSource(src);      
    }
    public static void Set(string src, string filename, string format)
    {
      REXLogger.GetInstance().Init();
      REXLogger.GetInstance().fileRef = filename;
      REXLogger.GetInstance().Format = format;
      REXLogger.GetInstance().setSource(src); 
    }
    public static void Set(string src, string filename, string format, Level level)
    {
      REXLogger.GetInstance().Init();
      REXLogger.GetInstance().fileRef = filename;
      REXLogger.GetInstance().Format = format;
      REXLogger.GetInstance().LogLevel = level;
      REXLogger.GetInstance().setSource(src);
    }

    //Format Exceptions
    public static string FormatException(Exception ex)
    {
      return ex.Message + "; StackTrace: " + ex.StackTrace;

    }

    //Log terms
    public static void Log(string msg)
    {
      REXLogger.GetInstance().LogTo(msg);
    }
    public static void Log(string msg, Exception ex)
    {
      REXLogger.GetInstance().LogTo(msg + ": " + FormatException(ex));
    }
    public static void Log(REXLogger.Level l, string msg)
    {
      REXLogger.GetInstance().LogTo(l, msg, REXLogger.LogCategory.NORMAL);
    }
    public static void Log(REXLogger.Level l, string msg, REXLogger.LogCategory cat)
    {
      REXLogger.GetInstance().LogTo(l, msg, cat);
    }
    public static void Log(REXLogger.Level l, string msg, Exception ex)
    {
      REXLogger.GetInstance().LogTo(l, msg + ": " + FormatException(ex), REXLogger.LogCategory.NORMAL);
    }
    public static void Log(REXLogger.Level l, string msg, Exception ex, LogCategory cat)
    {
      REXLogger.GetInstance().LogTo(l, msg + ": "+FormatException(ex), cat);
    }

    //Log function
    protected void LogTo(REXLogger.Level l, string msg, LogCategory cat)
    {      
      // A source name is needed before the event log is used; the default is AREX followed by the
      // executing assembly name.
      if (srcName == "")
      {
        setSource("");
      }
      try
      {
        
        bool done=true;
        // CRITICAL, ERROR, WARNING and NOTICE messages reach the event log before the level filter
        // is applied.
        if (l <= Level.NOTICE)
        {
          done = LogToEventLog(l, msg, cat);
        }
        // If the event log write fails, the message bypasses the filter and goes to the file.
        // Example: with LogLevel ERROR, a WARNING (3 > 2) stops here only when the event log
        // accepted it.
        if (done && l > LogLevel)
        {
          return;
        }

        // An empty file name turns file output off.
        if (fileRef != "")
        {
          string t = Format;

          string sdate = System.DateTime.Now.Date.ToShortDateString();
          string stime = System.DateTime.Now.ToShortTimeString();
          t = t.Replace("{date}", sdate);
          t = t.Replace("{time}", stime);
          // A level with no tag in levMap, such as OFF, throws here, and the catch below reports
          // it.
          t = t.Replace("{level}", levMap[l]);
          t = t.Replace("{message}", msg);

          StreamWriter sw;
          if (!File.Exists(fileRef))
          {
            sw = File.CreateText(fileRef);
          }
          else
          {
            sw = File.AppendText(fileRef);
          }
          sw.WriteLine(t);
          sw.Close();
        }      
      }
      catch(Exception )
      {
        // Any formatting or file failure is reported as one generic ERROR entry, and the result of
        // this call is ignored.
        LogToEventLog(Level.ERROR, "Write error to log file", LogCategory.NORMAL);
      }
    }
    protected bool LogToEventLog(Level l, string message, LogCategory cat)
    {
      bool processed;
      try
      {
        EventLog eventLogger = new EventLog();
        // The source is registered under LOG_NAME only when neither the log nor the source exists
        // yet.
        if ((!EventLog.Exists(LOG_NAME))&&(!EventLog.Exists(srcName)))
        {
          var escd = new EventSourceCreationData(srcName, LOG_NAME); //Source, LogName
          EventLog.CreateEventSource(escd);
          eventLogger.ModifyOverflowPolicy(OverflowAction.OverwriteOlder, 1);
        }
        // Entries use the fixed AREX source, and srcName appears only as a prefix in the message
        // text.
        eventLogger.Source = LOG_REX;
        eventLogger.Log = LOG_NAME;

        var t = EventLogEntryType.Information;
        var cNormal = cat;
        // Levels that are not listed, such as LOG and DEBUG, keep the Information type.
        switch (l)
        {
          case Level.WARNING: t = EventLogEntryType.Warning; break;
          case Level.NOTICE: t = EventLogEntryType.Information; break;
          case Level.ERROR: t = EventLogEntryType.Error; break;
          case Level.CRITICAL: t = EventLogEntryType.Error; cNormal = LogCategory.CRITICAL; break;
        }
        // The category is passed as its number: 0 for NORMAL, 1 for CRITICAL.
        eventLogger.WriteEntry(srcName + " - " + message, t, 0, (short)cNormal);
        processed = true;
      }
      catch
      {
        // Any exception, such as a failed source creation, tells LogTo that the entry was not
        // written.
        processed = false;
      }
      return processed;
    }

    // Sets the source name to AREX.[source], or AREX.[assembly name] when the source is empty.
    private void setSource(string src)
    {
      if (src == "")
      {
        src = Assembly.GetExecutingAssembly().GetName().Name;
      }
      srcName = LOG_REX + "." + src;
    }

    // Logs at the current level with only one parameter
    private void LogTo(string msg)
    {
      // Logs at the current LogLevel, so the message always passes the filter and reaches the file
      // when one is set.
      LogTo(lev, msg, LogCategory.NORMAL);
    }
  }
}
