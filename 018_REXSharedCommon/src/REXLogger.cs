/*
 * Writes leveled log messages through one lazily created shared instance. Severe levels go to the
 * Windows event log and, when a file path is set, formatted lines go to a text file. Callers pick
 * the source name, file path, format and level with the static Set overloads, then call the static
 * Log overloads, which all funnel into LogTo. LogTo fills in a default source name on first use,
 * passes levels up to NOTICE to LogToEventLog, applies the level threshold, and then appends to
 * the file. Settings live in instance fields of the shared object, so each Set call changes them
 * for all later callers.
 */
using System;
using System.Collections.Generic;
using System.IO;
using REX.Shared.Common;
using System.Diagnostics;
using System.Reflection;

namespace REX.Shared.Common
{
    ///<summary>
    /// Local logger implementation for AREX
    ///</summary>
    public class REXLogger
    {
        ///<summary>
        /// Logging level values
        ///</summary>
        public enum Level
        {
            /// <summary>
            /// Lower values are more severe. The threshold in LogTo passes a message whose value is
            /// at most LogLevel, so with ERROR it passes CRITICAL and ERROR.
            /// </summary>
            OFF = 0,
            CRITICAL = 1,
            ERROR = 2, 
            WARNING = 3,
            NOTICE = 4,
            LOG = 5,
            DEBUG = 6
        }
        
        /// <summary>
        /// Sent as the event log entry category; LogToEventLog forces CRITICAL for Level.CRITICAL
        /// messages.
        /// </summary>
        public enum LogCategory
        {
            NORMAL = 0,
            CRITICAL = 1
        }
        
        /// <summary>
        /// Name of the event log the entries go to. LOG_REX is the event source used when writing
        /// and the prefix of the full source name built in SetLogSource.
        /// </summary>
        public const string LOG_NAME = "Autodesk REX";
        public const string LOG_REX = "AREX";
        public const string LOG_REVIT = "Revit";
        public const string LOG_ENGINE = "Engine";
        

        ///<summary>
        /// Attribute for current logging level;
        ///</summary>
        private Level mLevel;


        /// <summary>
        /// Log file path
        /// </summary>
        private string mLogSource = "";

        /// <summary>
        /// Log full name
        /// </summary>
        private string mLogFullName = "";

        ///<summary>
        /// Log format
        ///</summary>
        private string mFormat;

            
        /// <summary>
        /// Logging level setter/getter
        /// </summary>
        public Level LogLevel
        {
            get { return mLevel; }
            set { mLevel=value; }
        }

        ///<summary>
        /// Format setter/getter
        ///</summary>
        public string Format
        {
            get { return mFormat; }
            set {mFormat=value;}
        }


        /// <summary>
        /// Maps each level except OFF to the tag substituted for {level}; filled by Init.
        /// </summary>
        private Dictionary<Level, string> mLevelStrings;


        /// <summary>
        /// Singleton pattern
        /// </summary>
        private static REXLogger mLoggerInstance;

        /// <summary>
        /// CTor for logger instance
        /// </summary>
        public REXLogger()
        {
            
        }

        ///<summary>
        /// Initializes the logger
        /// Optional
        /// Will be automatically initialized with default values if not invoked
        ///</summary>
        public void Init()
        {
            LogLevel = Level.ERROR;
            mLevelStrings = new System.Collections.Generic.Dictionary<Level, string>();
            mLevelStrings[Level.DEBUG] = "[D]";
            mLevelStrings[Level.LOG] = "[L]";
            mLevelStrings[Level.NOTICE] = "[N]";
            mLevelStrings[Level.WARNING] = "[W]";
            mLevelStrings[Level.ERROR] = "[E]";
            mLevelStrings[Level.CRITICAL] = "[C]";

            // The placeholders {date}, {time}, {level} and {message} are replaced in LogTo; any
            // other text is kept as is.
            Format = "{date} {time} - {level} - {message}";
        }


        private static bool _inited;
        
        /// <summary>
        /// Gets logger instance
        /// </summary>
        /// <returns></returns>
        public static REXLogger GetInstance()
        {
            // The flag, not a null check, decides creation. Init runs here so mLevelStrings is set
            // before any LogTo uses it.
            if (!_inited)
            {
                mLoggerInstance = new REXLogger();
                mLoggerInstance.Init();
                _inited = true;
            }
            return mLoggerInstance;
        }

        
        public static void Set(string src)
        {
            // Each Set overload calls Init first, which resets LogLevel to ERROR and Format to the
            // default, so settings not passed in do not survive from an earlier Set. Init does not
            // touch mLogSource.
            GetInstance().Init();
            GetInstance().SetLogSource(src);
        }

        public static void Set(string src, string filename)
        {
            GetInstance().Init();
            // mLogSource holds the log file path; LogTo writes to a file only when it is
            // non-empty.
            GetInstance().mLogSource = filename;
            GetInstance().SetLogSource(src);
        }

        public static void Set(string src, string filename, string format)
        {
            GetInstance().Init();
            GetInstance().mLogSource = filename;
            GetInstance().Format = format;
            GetInstance().SetLogSource(src);
        }

        public static void Set(string src, string filename, string format, Level level)
        {
            GetInstance().Init();
            GetInstance().mLogSource = filename;
            GetInstance().Format = format;
            GetInstance().LogLevel = level;
            GetInstance().SetLogSource(src);
        }



        public static string FormatException(Exception ex)
        {
            return ex.Message + "; StackTrace: " + ex.StackTrace;
        }

        public static void Log(String msg)
        {
            // With no level given, the message takes the current LogLevel as its level, so it
            // always passes the threshold check in LogTo.
            GetInstance().LogA(msg);
        }

        public static void Log(String msg, Exception ex)
        {
            GetInstance().LogA(msg + ": " + FormatException(ex));
        }

        public static void Log(Level l, String msg)
        {
            GetInstance().LogTo(l, msg, LogCategory.NORMAL);
        }

        public static void Log(Level l, String msg, LogCategory cat)
        {
            GetInstance().LogTo(l, msg, cat);
        }

        public static void Log(Level l, String msg, Exception ex)
        {
            GetInstance().LogTo(l, msg + ": " + FormatException(ex), LogCategory.NORMAL);
        }

        public static void Log(Level l, String msg, Exception ex, LogCategory cat)
        {
            GetInstance().LogTo(l, msg + ": " + FormatException(ex), cat);
        }
       
        protected void LogTo(Level l, String msg, LogCategory cat)
        {
            // Fills in the default source name, AREX plus the executing assembly name, if no Set
            // call has run yet.
            if (mLogFullName == "") 
            {
                // Init with default values
                SetLogSource("");
            }
            
            
            try
            {
                bool log = true;
                
                // Levels OFF through NOTICE go to the event log first.
                if (l <= Level.NOTICE)
                {
                    log = LogToEventLog(l, msg, cat);
                }

                // The threshold applies only after a successful event log write. If that write
                // failed, the message goes on to the file whatever its level.
                if (log)
                {
                    if (l > LogLevel) return;
                }

                if (mLogSource != "")
                {
                    string log_msg = Format;
                    string date_str = DateTime.Now.ToShortDateString();
                    string time_str = DateTime.Now.ToShortTimeString();
                    log_msg = log_msg.Replace("{date}", date_str);
                    log_msg = log_msg.Replace("{time}", time_str);
                    // Level.OFF has no entry in mLevelStrings, so this lookup throws for it and
                    // the catch below runs.
                    log_msg = log_msg.Replace("{level}", mLevelStrings[l]);
                    log_msg = log_msg.Replace("{message}", msg);

                    StreamWriter sw;
                    // The file is opened and closed on every message: created if absent and
                    // appended to otherwise.
                    if (!File.Exists(mLogSource))
                    {
                        sw = File.CreateText(mLogSource);
                    }
                    else
                    {
                        sw = File.AppendText(mLogSource);
                    }
                    sw.WriteLine(log_msg);
                    sw.Close();
                }

                

            }
            catch (Exception)
            {
                // Something went wrong
                LogToEventLog(Level.ERROR, "Write error to log file", LogCategory.NORMAL);
            }
        }

        protected bool LogToEventLog(Level l, String message, LogCategory cat)
        {
            EventLog logger;
            try
            {
                logger = new EventLog();
                // Registers mLogFullName as a source in the LOG_NAME log only when neither a log
                // of that name nor one named mLogFullName exists yet.
                if (!EventLog.Exists(REXLogger.LOG_NAME) && !EventLog.Exists(mLogFullName))
                {
                    EventSourceCreationData sourceData = new EventSourceCreationData(mLogFullName, LOG_NAME);
                    EventLog.CreateEventSource(sourceData);
                    logger.ModifyOverflowPolicy(OverflowAction.OverwriteOlder, 1);
                }

                logger.Source = LOG_REX;
                logger.Log = LOG_NAME;

                EventLogEntryType type = EventLogEntryType.Information;
                LogCategory category = cat;


                // WARNING maps to Warning; NOTICE and any unlisted level map to Information; ERROR
                // and CRITICAL map to Error. CRITICAL also sets the CRITICAL category.
                switch (l)
                {
                    case Level.WARNING:
                        type = EventLogEntryType.Warning;
                        break;

                    case Level.NOTICE:
                        type = EventLogEntryType.Information;
                        break;

                    case Level.ERROR:
                        type = EventLogEntryType.Error;

                        break;
                    case Level.CRITICAL:
                        type = EventLogEntryType.Error;
                        category = LogCategory.CRITICAL;
                        break;
                }
                // The text is prefixed with mLogFullName, so entries from different sources that
                // share the AREX source stay distinguishable. Any exception above makes the method
                // return false instead of throwing.
                logger.WriteEntry(mLogFullName + " - " + message, type, 0, (short)category);
                return true;
            }
            catch { return false; }
        }

        
        private void SetLogSource(string src)
        {
            if (src == "")
            {
                // For example, Set(LOG_ENGINE) gives AREX.Engine, while an empty src uses the name
                // of the assembly that holds this class.
                src = Assembly.GetExecutingAssembly().GetName().Name;
            }
            mLogFullName = LOG_REX + "." + src;
        }


        private void LogA(string msg)
        {
            LogTo(mLevel, msg, LogCategory.NORMAL);
        }


    }
}
