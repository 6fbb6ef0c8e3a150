/*
 * Adds nothing to REXXMLHelper; settings parsing calls its attribute readers through this name.
 */
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
    public class REXExtensionXML : REXXMLHelper
    {
    }
}
