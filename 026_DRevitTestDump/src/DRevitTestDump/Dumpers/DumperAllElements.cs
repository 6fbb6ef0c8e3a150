/*
 * Walks every element and element type in the document and writes a simplified XML record for each
 * FamilyInstance and each BoundaryConditions element, skipping all other kinds. Each record's end
 * tag is written in a finally block, so the nesting stays balanced even if reading a property
 * throws partway through.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace DRevitTestDump.Dumpers
{
    class DumperAllElements : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                if (element is FamilyInstance)
                {
                    FamilyInstance fi = element as FamilyInstance;

                    // The tag suffix is the Robot user number; instances without an "RM User
                    // Number" parameter get -1, so several can share the tag FamilyInstance_-1.
                    _writer.WriteStartElement("FamilyInstance_" + GetElementRobotUserNumber(element));
                    try
                    {
                        _writer.WriteElementString("Name", element.Name);
                        // Elements without a category write an empty Category value instead of
                        // failing.
                        _writer.WriteElementString("Category", ((element.Category == null) ? "" : element.Category.Name));
                        _writer.WriteElementString("Type", element.GetType().ToString());

                        _writer.WriteElementString("StructuralMaterialType", fi.StructuralMaterialType.ToString());
                        DumpLocation("Location", fi.Location);

                        // The single-argument overload writes every parameter except the unstable
                        // id parameters listed in DumperBase.
                        DumpParameters(element);
                    }
                    finally
                    {
                        _writer.WriteEndElement();
                    }
                }
                else if (element is BoundaryConditions)
                {
                    BoundaryConditions bc = element as BoundaryConditions;

                    // Boundary conditions are tagged by their Revit integer id, not by a Robot
                    // user number.
                    _writer.WriteStartElement("BoundaryConditions_" + element.Id.IntegerValue.ToString());
                    try
                    {
                        _writer.WriteElementString("Name", element.Name);
                        _writer.WriteElementString("Category", ((element.Category == null) ? "" : element.Category.Name));
                        _writer.WriteElementString("Type", element.GetType().ToString());

                        DumpLocation("Location", bc.Location);
					}
                    finally
                    {
                        _writer.WriteEndElement();
                    }
                }
            }
        }
    }
}
