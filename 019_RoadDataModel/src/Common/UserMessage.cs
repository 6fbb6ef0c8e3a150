/*
 * Pairs a message text with format parameters for display; the parameters can only be set through
 * the constructors.
 */
using System;

namespace RoadDataModel.Common
{
    [Serializable()]
    public class UserMessage
    {

        public UserMessage(string message, params MessageParam[] parameters)
        {
            Message = message;
            Parameters = parameters;
        }

        public UserMessage(string message)
        {
            Message = message;
            // Gives a non-null, empty parameter array when no parameters are passed.
            Parameters = new MessageParam[0];
        }

        public string Message
        {
            get;
            set;
        }

        public object[] Parameters
        {
            get;
            private set;
        }
    }
}
