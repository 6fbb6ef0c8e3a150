using System;

namespace RoadDataModel.Exceptions
{
    /// <summary>
    /// A BrinoZaException raised by LandXML operations, and caught with the base type.
    /// </summary>
    public class LandXMLOperationException : BrinoZaException
    {
        public LandXMLOperationException(string message, Exception innerException) : base(message, innerException)
        {
        }

        public LandXMLOperationException(string message) : base(message)
        {
        }
    }
}
