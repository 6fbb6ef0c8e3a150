/*
 * Describes a parameter slot identified either by a ParameterType or by a Guid and a name,
 * carrying an arbitrary value in Object.
 */
using System;

namespace REX.Common
{
    public class REXParameter
    {
        public enum ParameterState
        {
            Missing,
            Ok,
            Copied,
            Other,
            Deleted
        }

        public enum ParameterType
        {
            Parameters,
            Extension,
            Id,
            Group,
            New,
            Data,
            Data1,
            Data2,
            Data3,
            Data4,
            Position,
            Extensions,
            Buffer,
            Buffer1,
            Buffer2,
            Buffer3,
            Buffer4,
            Buffer5,
            Buffer6,
            Buffer7,
            Buffer8,
            Buffer9,
            Tag,
            ViewId
        }

        /// <summary>
        /// MaxData counts the five Data slots (Data to Data4), and MaxBuffer counts the ten Buffer
        /// slots (Buffer to Buffer9).
        /// </summary>
        public const int MaxData = 5;
        public const int MaxBuffer = 10;
        public Guid Id;
        public string Name;
        public ParameterType Type;
        public object Object;

        public REXParameter(ParameterType Type)
        {
            this.Type = Type;
            // The name is the enum member's name, so ParameterType.Buffer3 gives "Buffer3"; Id
            // stays at its default.
            Name = Type.ToString();
        }

        /// <summary>
        /// Type is left at its default, the first member Parameters.
        /// </summary>
        public REXParameter(Guid Id, string Name)
        {
            this.Id = Id;
            this.Name = Name;
        }
    }
}
