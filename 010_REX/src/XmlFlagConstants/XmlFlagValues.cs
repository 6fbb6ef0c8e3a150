/*
 * String constants for an XML library tag name and the true/false text values.
 */
namespace XmlFlagConstants
{
    /// <summary>
    /// Константы
    /// </summary>
    internal struct XmlFlagValues
    {
        public const string LibraryTag = "ROXML";
        public const string TrueText = "true";
        public const string FalseText = "false";
    }

}
