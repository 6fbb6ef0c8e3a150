/*
 * Writes chosen built-in parameters for each family instance whose Robot user number is in
 * Query.BarsNumbers, one element_<number> XML element each, and a single error element when none
 * match.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace RobotBarDumps
{
    class RobotBarDumper : ElementDumping.ElementDumper
    {
        internal override void Dump()
        {
            List <Element> elements = GetElements ();
            int count = 0;
            foreach (Element param in elements)
            {
                if (param is FamilyInstance)
                {
                    FamilyInstance instance = param as FamilyInstance;
                    // Returns -1 when the instance has no "RM User Number" parameter, so such
                    // instances match only if -1 is in the set.
                    int userNumber = GetRobotUserNumber (instance);
                    if (Query.BarsNumbers.Contains (userNumber))
                    {
                        count++;
                        XmlOutput.WriteStartElement ("element_" + userNumber.ToString());
                        try
                        {
                            WriteBarParameters (XmlOutput, instance);
                        }
                        finally
                        {
                            XmlOutput.WriteEndElement ();
                        }
                    }
                }
            }
            // count tracks matches so the error element is written only when nothing matched.
            if (count == 0)
            {
                XmlOutput.WriteElementString ("error", "no elements found with Robot User Number in set {" + Query.BarsNumbers.ToString () + "}");
            }
        }

        private void WriteBarParameters (XmlWriter writer, Element bar)
        {
            Element element = bar;
            List <BuiltInParameter> bips = new List <BuiltInParameter> ();
            // These four ids make a non-empty list, so WriteBuiltInParameters writes only
            // parameters whose internal definition has one of them.
            bips.Add ((BuiltInParameter) (-1001537));
            bips.Add ((BuiltInParameter) (-1001536));
            bips.Add ((BuiltInParameter) (-1001515));
            bips.Add ((BuiltInParameter) (-1001516));
            WriteBuiltInParameters (element, bips);
        }
    }
}
