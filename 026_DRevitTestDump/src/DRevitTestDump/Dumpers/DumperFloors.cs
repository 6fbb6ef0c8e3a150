/*
 * Writes a Floor_<suffix> record for every Floor in the document. In the full mode each record
 * holds the common element data, the floor type name, the structural usage and the remaining
 * parameters. In the unstable mode it holds only the unstable id parameters.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperFloors : DumperBase
    {       
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                if (element is Floor)
                {
                    Floor floor = element as Floor;

                    // The suffix is the Robot user number when it is positive, otherwise the
                    // escaped name or the Revit id.
                    _writer.WriteStartElement("Floor_" + GetElementIdSuffix(element));
                    try
                    {
						if (_dumpQuery.UnstableValues)
						{
							DumpUnstableParameters(element);
						}
						else
						{
							DumpElementData(element);
							DumpFloorData(floor);
							DumpParameters(element);
						}
                    }
                    finally
                    {
                        _writer.WriteEndElement();
                    }
                }
            }
        }

        private void DumpFloorData(Floor floor)
        {
            // This is the type name as given, not escaped, because it is written as element text
            // rather than as a tag.
            _writer.WriteElementString("FloorType.Name", floor.FloorType.Name);
            _writer.WriteElementString("StructuralUsage", floor.StructuralUsage.ToString());
        }
    }
}
