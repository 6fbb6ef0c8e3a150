/*
 * Holds one named parameter entry: an id, a name, a ParameterType and an untyped Object payload.
 */
using System;
using System.Xml.XPath;
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
    ///<summary>
    /// Data storage for parameters and status of extension element's parameters
    ///</summary>
    public class REXParameter
    {
        public enum ParameterState
        {
            Missing = 0,
            Ok = 1,
            Copied = 2,

            //Revit alternative value
            Other = 3,
        }


        public enum ParameterType
        {
            Parameters = 0,
            Extension = 1,
            Id = 2,
            Group = 3,
            New = 4,


            Data = 5,
            Data1 = 6,
            Data2 = 7,
            Data3 = 8,
            Data4 = 9,

            Position = 10,

            Extensions = 11,

            Buffer = 12,
            Buffer1 = 13,
            Buffer2 = 14,
            Buffer3 = 15,
            Buffer4 = 16,
            Buffer5 = 17,
            Buffer6 = 18,
            Buffer7 = 19,
            Buffer8 = 20,
            Buffer9 = 21,

            Tag = 22,


            ViewId = 23,
        }

        /// <summary>
        /// Equals the count of Data members in ParameterType (Data through Data4), as MaxBuffer
        /// does for Buffer through Buffer9.
        /// </summary>
        public const int MaxData = 5;

        public const int MaxBuffer = 10;

        public Guid Id;
        public string Name;
        public ParameterType Type;

        /// <summary>
        /// Object has no type constraint; callers must cast it back to whatever they stored.
        /// </summary>
        public object Object;

        //Can be created only from explicit parameter type
        public REXParameter(ParameterType Type)
        {
            // Name takes the enum member's name, so ParameterType.Buffer3 gives "Buffer3"; Id
            // stays Guid.Empty.
            this.Type = Type;
            this.Name = Type.ToString();
        }

        public REXParameter(Guid Id, string Name)
        {
            // Type stays at its default, ParameterType.Parameters, with this constructor.
            this.Id = Id;
            this.Name = Name;
        }
    }
}
