using System;

namespace REX.Common.Revit.Concrete
{
    /// <summary>
    /// Specifies type of storage
    /// </summary>
    public enum eStorageType
    {
        /// <summary>
        /// Unassigned.
        /// </summary>
        None = 0,

        /// <summary>
        /// Integer values.
        /// A generic integer.
        /// </summary>
        Integer = 1,

        /// <summary>
        /// Floating point values.
        /// Usually represents a measurable quantity such as length or material property.
        /// </summary>
        Double = 2,

        /// <summary>
        /// A string value.
        /// </summary>
        String = 3,

        /// <summary>
        /// An ElementId pointing to another element in the datbase.
        /// </summary>
        ElementId = 4,

    }
}
