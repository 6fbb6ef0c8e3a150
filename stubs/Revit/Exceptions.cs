// Stand-in for the BIM host's API: Autodesk.Revit.Exceptions (the exceptions its calls throw).
using System;

namespace Autodesk.Revit.Exceptions
{
    /// <summary>
    /// Mirrors the host API's exception types, each derived, directly or not, from
    /// System.ApplicationException.
    /// </summary>
    public class ApplicationException : System.ApplicationException
    {
        public ApplicationException() { }
        public ApplicationException(string message) : base(message) { }
    }

    public class InvalidOperationException : ApplicationException
    {
        public InvalidOperationException() { }
        public InvalidOperationException(string message) : base(message) { }
    }

    public class ArgumentException : ApplicationException
    {
        public ArgumentException() { }
        public ArgumentException(string message) : base(message) { }
    }
}
