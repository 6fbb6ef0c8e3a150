using Autodesk.Revit.UI;
using Autodesk.Revit.DB;

using Autodesk.REX.Common;

namespace REX.Common
{
	public class REXExtensionData
	{
		public enum DataMode
		{
			ModeNone		= 0, //Used generally if base object does not exist
			ModeFile		= 1, //The object default mode used when launching a new extension
			ModeObject      = 2, //The object data stored in REX place holder(2013)
			ModeProject     = 3  //The file data used as placeholder (because object is not present)
		};
	}
}
