/*
 * An empty subclass that makes REXXMLHelper's inherited members available under this name.
 */
using Autodesk.REX.Common;

namespace REX.Common
{
	class REXExtensionXML : Autodesk.REX.Common.REXXMLHelper
	{
	}
}
