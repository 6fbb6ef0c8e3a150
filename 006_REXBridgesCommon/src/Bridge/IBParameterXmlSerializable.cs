using System;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Provides a common interface wich can be serialized using XmlDocument.
    /// <seealso cref="IBParameter"/>
    /// </summary>
    public interface IBParameterXmlSerializable : IBParameter
    {
        /// <summary>
        /// Gets or sets a value that represents the parameter name used in the Bridge context and the BParameterDialog.
        /// </summary>
        new String BridgeName { get; set; }
        /// <summary>
        /// Gets or sets a String representing the value of the parameter.
        /// </summary>
        new String Text { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is visible.
        /// </summary>
        new Boolean Visible { get; set; }
        /// <summary>
        /// Gets or sets a String representing the unit symbol.
        /// </summary>
        new String Symbol { get; set; }
    }
}
