/*
 * Runs DumpTemplate over every FloorType, tagged by escaped name, and adds whether the type is a
 * foundation slab.
 */
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
	class DumperFloorTypes : DumperBase
	{
		internal override void Dump()
		{
			DumpTemplate(delegate (Element element) { return !(element as FloorType == null); },
				"FloorType",
				delegate (Element element) { DumpFloorTypeData((FloorType)element); },
				delegate (Element element) { return EscapeToTagName(element.Name); });
		}

		private void DumpFloorTypeData(FloorType floorType)
		{
			// Written as the text True or False.
			_writer.WriteElementString("IsFoundationSlab", floorType.IsFoundationSlab.ToString());
		}
	}
}
