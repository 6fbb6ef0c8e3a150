/*
 * Writes the four beam end release parameters (lateral and rotation, both ends) for each
 * FamilyInstance whose Robot user number is in the query's BarsNumbers set. Each match gets an
 * element_<number> wrapper, closed in a finally block. The matches are counted, and when none are
 * found a single error element is written instead of any wrapper.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using System.Xml;

namespace DRevitTestDump.Dumpers
{
    class DumperBarReleases : DumperBase
    {
        internal override void Dump()
        {
            List<Element> elements = GetElements();

            int printed = 0;
            foreach (Element element in elements)
            {
                if (element is FamilyInstance)
                {
                    FamilyInstance fi = element as FamilyInstance;

                    // This is -1 when the instance has no "RM User Number" parameter.
                    int id = GetElementRobotUserNumber(fi);
                    if (_dumpQuery.BarsNumbers.Contains(id))
                    {
                        printed++;
                        _writer.WriteStartElement("element_" + id.ToString());
                        try
                        {
                            DumpReleases(_writer, fi);
                        }
                        finally
                        {
                            _writer.WriteEndElement();
                        }
                    }
                }                
            }

            // With no matches the output still holds an explicit error node, so an empty result
            // can be told apart from a missing dump.
            if (printed == 0)
            {
                _writer.WriteElementString("error", "no elements found with Robot User Number in set {" 
                    + _dumpQuery.BarsNumbers.ToString() + "}");
            }
        }

         private void  DumpReleases(XmlWriter writer, Element element)
        {
            // Because this list is non-empty, only internal parameters whose BuiltInParameter is
            // one of these four are written, each named by its enum text, for example
            // STRUCTURAL_BEAM_END0_LATERAL_RELEASE.
            DumpParameters(element, new List<BuiltInParameter>
            {
                BuiltInParameter.STRUCTURAL_BEAM_END0_LATERAL_RELEASE,
                BuiltInParameter.STRUCTURAL_BEAM_END1_LATERAL_RELEASE,
                BuiltInParameter.STRUCTURAL_BEAM_END0_ROTATION_RELEASE,
                BuiltInParameter.STRUCTURAL_BEAM_END1_ROTATION_RELEASE
            });
        }
    }
}
