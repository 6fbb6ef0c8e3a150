/*
 * Writes a record for every Level in the document, tagged by the level name with spaces replaced
 * and any other characters that are invalid in XML encoded. In the full mode each record holds the
 * common element data, both elevation values and the remaining parameters. In the unstable mode it
 * holds only the unstable id parameters. Levels whose names differ only by spaces versus
 * underscores end up with the same tag.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;
using System.Xml;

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

                    // Spaces are replaced, and any other character in a level name that is not
                    // valid in an XML name is encoded before it goes into the tag.
                    _writer.WriteStartElement(XmlConvert.EncodeLocalName("Level_" + element.Name.Replace(" ", "_")));
                    try
                    {
                        // This follows the same mode switch as DumpTemplate.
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
            // Both values are written with the current culture's double formatting.
            _writer.WriteElementString("Elevation", level.Elevation.ToString());
            _writer.WriteElementString("ProjectElevation", level.ProjectElevation.ToString());
        }
    }
}
