/*
 * Writes a Wall_<suffix> record for every Wall in the document. In the full mode each record holds
 * the common element data, then the wall type name, width, orientation vector and structural
 * usage, then the remaining parameters. In the unstable mode it holds only the unstable id
 * parameters.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace DRevitTestDump.Dumpers
{
    class DumperWalls : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                if (element is Wall)
                {
                    Wall wall = element as Wall;

                    // The suffix is the Robot user number when it is positive, otherwise the
                    // escaped name or the Revit id.
                    _writer.WriteStartElement("Wall_" + GetElementIdSuffix(element));
                    try
                    {
						if (_dumpQuery.UnstableValues)
						{
							DumpUnstableParameters(element);
						}
						else
						{
							DumpElementData(element);
							DumpWallData(wall);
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

        private void DumpWallData(Wall wall)
        {
            _writer.WriteElementString("WallType.Name", wall.WallType.Name);
            _writer.WriteElementString("Width", wall.Width.ToString());

            // The orientation is an XYZ vector, so it goes through DumpPoint and is written in the
            // same text form as a location point.
            DumpPoint("Orientation", wall.Orientation);

            _writer.WriteElementString("StructuralUsage", wall.StructuralUsage.ToString());
        }
    }
}
