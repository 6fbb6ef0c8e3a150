/*
 * Base type of RoadOperationException and LandXMLOperationException, so one catch handles both;
 * each constructor only forwards to Exception.
 */
using System;

namespace RoadDataModel.Exceptions
{
    public class BrinoZaException : Exception
    {
        public BrinoZaException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        public BrinoZaException(string message)
            : base(message)
        {
        }
    }
}
