using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace DRevitTestDump.Dumpers
{
    class DumperLevels : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            foreach (Element element in elements)
            {
                if (element is Level)
                {
                    Level level = element as Level;

                    // Only spaces are replaced, so other characters in a level name go into the
                    // tag unchanged; a name that is not a valid XML name makes the writer throw.
                    _writer.WriteStartElement("Level_" + element.Name.Replace(" ", "_"));
                    try
                    {
                        if (_dumpQuery.UnstableValues)
                        {
                            DumpUnstableParameters(element);
                        }
                        else
                        {
                            DumpElementData(element);
                            DumpLevelData(level);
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

        private void DumpLevelData(Level level)
        {
            _writer.WriteElementString("Elevation", level.Elevation.ToString());
            _writer.WriteElementString("ProjectElevation", level.ProjectElevation.ToString());
        }
    }
}
