/*
 * Declares an XML helper class that adds no members to REXXMLHelper.
 */
namespace RexXmlHelpers
{
    using Autodesk.REX.Common;
    using REX.Common;
    using REX.DSteelConnBeamData;

    internal class ExtensionXmlHelper : REXXMLHelper
    {
    }
}
