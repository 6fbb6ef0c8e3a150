using System;

namespace RoadDataModel.Common
{
    /// <summary>
    /// Used to provide parameters to unification error block
    /// provided also types of parameters to used - for convert back to config steering dependend
    /// </summary>
    [Serializable]
    public class MessageParam
    {
        /// <summary>
        /// Message parameter with a type tag used when formatting it back for display.
        /// </summary>
        private object _value;
        private ParamType _type;

        public MessageParam(object value, ParamType type)
        {
            _value = value;
            _type = type;
        }

        public MessageParam(string value)
        {
            _value = value;
            _type = ParamType.String;
        }

        /// <summary>
        /// A double is always treated as a length, never as an angle or station.
        /// </summary>
        public MessageParam(double value)
        {
            _value = value;
            _type = ParamType.Length;
        }

        public object Value { get { return _value; } }
        public ParamType Type { get { return _type; } }

        public enum ParamType
        {
            Length, Angle, String, Station, File
        }
    }
}
