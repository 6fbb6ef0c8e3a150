/*
 * Raised by the curve code here, for example for null parabola points, an arc tangent that cannot
 * be oriented, or a layer thicker than an arc radius.
 */
using System;

namespace RoadDataModel.Exceptions
{
    public class RoadOperationException : BrinoZaException
    {
        public RoadOperationException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        public RoadOperationException(string message)
            : base(message)
        {
        }
    }
}
