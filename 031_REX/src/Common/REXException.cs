using System;

namespace REX.Common
{
    /// <summary>
    /// An error of the REX engine or its geometry that the caller may catch and report.
    /// </summary>
    public class REXException : Exception
    {
        public REXException()
        {
        }

        public REXException(string Message)
            : base(Message)
        {
        }

        public REXException(string Message, Exception Inner)
            : base(Message, Inner)
        {
        }
    }
}
