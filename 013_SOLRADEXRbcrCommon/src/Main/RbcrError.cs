using System;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Error information tracing.
    /// </summary>
    public static class RbcrError
    {
        #region Properties.
        private static string _application = "";
        /// <summary>
        /// Gets/Sets application name where error processing.
        /// </summary>
        public static string Application
        {
            get { return _application; }
            set { _application = value; }
        }

        /// <summary>
        /// One global code for the whole process; successful calls never reset it, so Clear it
        /// before an operation whose failure you want to detect.
        /// </summary>
        private static ERbcrErrorCode _errorCode = ERbcrErrorCode.None;
        /// <summary>
        /// Gets/sets error code
        /// value more than zero is definite error.
        /// DefaultValue = 0 - no error.
        /// </summary>
        public static ERbcrErrorCode Code
        {
            get { return _errorCode; }
            set { _errorCode = value; }
        }

        /// <summary>
        /// Whether the error is set.
        /// </summary>
        public static bool IsSet
        {
            // Any value other than None counts as an error, including NotSpecified.
            get { return Code != ERbcrErrorCode.None; }
        }
        #endregion

        /// <summary>
        /// Clear error after handling.
        /// </summary>
        public static void Clear()
        {
            Code = ERbcrErrorCode.None;
        }

        /// <summary>
        /// Show error information with caption.
        /// </summary>
        /// <param name="ex"></param>
        /// <param name="caption"></param>
        public static void Info(Exception ex, string caption)
        {
            if (null != ex)
            {
                Info(ex.Message, caption);
            }
        }
        /// <summary>
        /// Show error information.
        /// </summary>
        /// <param name="ex"></param>
        public static void Info(Exception ex)
        {
            if (null == ex)
                return;
            // An RbcrException gets its method-based full name as the caption; other exceptions
            // get an empty caption.
            if (ex is RbcrException)
                Info(ex.Message, ((RbcrException)ex).FullName);
            else
                Info(ex.Message, "");
        }
        /// <summary>
        /// Show error information.
        /// </summary>
        /// <param name="message"></param>
        public static void Info(string message, string caption)
        {
        }
    }
}
