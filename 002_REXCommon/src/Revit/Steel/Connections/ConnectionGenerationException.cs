/*
 * Exception that carries only a message, passed unchanged to the base Exception.
 */
using System;

namespace REX.Common.Revit.Steel.Connections
{
    public class ConnectionGenerationException : Exception
    {
        public ConnectionGenerationException(String msg) : base(msg) { }
    }
}
