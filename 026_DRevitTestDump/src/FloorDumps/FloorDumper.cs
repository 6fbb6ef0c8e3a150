/*
 * Writes one Floor_<label> element per Floor, repeating the steps of DumpFilteredElements inline:
 * only ignored-key parameters when Query.UnstableValues is set, otherwise element info, floor type
 * name and structural usage, then the remaining parameters.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using Autodesk.Revit.DB;

namespace FloorDumps
{
    class FloorDumper : ElementDumping.ElementDumper
    {
        internal override void Dump()
        {
            List <Element> elements = GetElements ();
            foreach (Element param in elements)
            {
                if (param is Floor)
                {
                    Floor floor = param as Floor;
                    // GetElementLabel prefers the Robot user number, so a floor can appear as
                    // Floor_12_RobotUserNumber instead of by name.
                    XmlOutput.WriteStartElement ("Floor_" + GetElementLabel (param));
                    try
                    {
                        if (Query.UnstableValues)
                        {
                            WriteIgnoredParameters (param);
                        }
                        else
                        {
                            WriteElementInfo (param);
                            WriteFloorInfo (floor);
                            WriteUserParameters (param);
                        }
                    }
                    finally
                    {
                        // finally keeps the element closed if writing its contents throws.
                        XmlOutput.WriteEndElement ();
                    }
                }
            }
        }

        private void WriteFloorInfo (Floor floor)
        {
            XmlOutput.WriteElementString ("FloorType.Name", floor.FloorType.Name);
            XmlOutput.WriteElementString ("StructuralUsage", floor.StructuralUsage.ToString());
        }
    }
}
