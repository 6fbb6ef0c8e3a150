/*
 * Declares an internal subclass of REXXMLHelper that adds no members.
 */
using Autodesk.REX.Common;

namespace XmlSupport
{
	internal class XmlHelper : REXXMLHelper
	{
		public XmlHelper()
		{
		}
	}
}
